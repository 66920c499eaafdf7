Partial Class frmPellaRix
    Inherits System.Windows.Forms.Form

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPellaRix))
        Dim ImageBorder7 As SysaVo.ChartFX.Borders.ImageBorder = New SysaVo.ChartFX.Borders.ImageBorder(SysaVo.ChartFX.Borders.ImageBorderType.DragBeveled)
        Dim TitleDockable8 As SysaVo.ChartFX.TitleDockable = New SysaVo.ChartFX.TitleDockable()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim TitleDockable3 As SysaVo.ChartFX.TitleDockable = New SysaVo.ChartFX.TitleDockable()
        Dim TitleDockable4 As SysaVo.ChartFX.TitleDockable = New SysaVo.ChartFX.TitleDockable()
        Dim ImageBorder6 As SysaVo.ChartFX.Borders.ImageBorder = New SysaVo.ChartFX.Borders.ImageBorder(SysaVo.ChartFX.Borders.ImageBorderType.DragBeveled)
        Dim TitleDockable1 As SysaVo.ChartFX.TitleDockable = New SysaVo.ChartFX.TitleDockable()
        Me.txtabgelesen = New System.Windows.Forms.StatusBar()
        Me.status_Programmfortschritt = New System.Windows.Forms.StatusBarPanel()
        Me.status_PVQualität = New System.Windows.Forms.StatusBarPanel()
        Me.status_PVAufstellung = New System.Windows.Forms.StatusBarPanel()
        Me.status_PVPvorgabe = New System.Windows.Forms.StatusBarPanel()
        Me.status_PVUvorgabe = New System.Windows.Forms.StatusBarPanel()
        Me.status_Zeit = New System.Windows.Forms.StatusBarPanel()
        Me.btnFwd = New System.Windows.Forms.Button()
        Me.btnRwd = New System.Windows.Forms.Button()
        Me.tmrStartLaden = New System.Windows.Forms.Timer(Me.components)
        Me.NeuDlg = New System.Windows.Forms.OpenFileDialog()
        Me.tmrBerechnung = New System.Windows.Forms.Timer(Me.components)
        Me.lblSMesszeitraum = New System.Windows.Forms.Label()
        Me.lblMesszeitraum = New System.Windows.Forms.Label()
        Me.alleToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblStatus_Anzeige = New System.Windows.Forms.Label()
        Me.btnMesswerte_einlesen = New System.Windows.Forms.Button()
        Me.btnTablespeichern = New System.Windows.Forms.Button()
        Me.btnMeltevo_auslesen = New System.Windows.Forms.Button()
        Me.btnBerechnung = New System.Windows.Forms.Button()
        Me.GrpQualitaet = New System.Windows.Forms.GroupBox()
        Me.btnModulanzerweitert = New System.Windows.Forms.Button()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.grpAufstellung = New System.Windows.Forms.GroupBox()
        Me.radAUFfrei = New System.Windows.Forms.RadioButton()
        Me.radAUfisoliert = New System.Windows.Forms.RadioButton()
        Me.radAuf3cmneu = New System.Windows.Forms.RadioButton()
        Me.btnFrwd = New System.Windows.Forms.Button()
        Me.btnFfwd = New System.Windows.Forms.Button()
        Me.btnrwd2 = New System.Windows.Forms.Button()
        Me.btnfwd2 = New System.Windows.Forms.Button()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.tabEingabe = New System.Windows.Forms.TabPage()
        Me.btnanlagenueberwachung = New System.Windows.Forms.Button()
        Me.btnnexteingabe = New System.Windows.Forms.Button()
        Me.btnproopen = New System.Windows.Forms.Button()
        Me.pbdateiladen = New System.Windows.Forms.ProgressBar()
        Me.tabWerte = New System.Windows.Forms.TabPage()
        Me.grpinvvalue = New System.Windows.Forms.GroupBox()
        Me.lbllowbesch = New System.Windows.Forms.Label()
        Me.lblokbesch = New System.Windows.Forms.Label()
        Me.lblLowtext = New System.Windows.Forms.Label()
        Me.lblhighbesch = New System.Windows.Forms.Label()
        Me.lblHightext = New System.Windows.Forms.Label()
        Me.Lbloktext = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblberech = New System.Windows.Forms.Label()
        Me.lblgele = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.grpexportfile = New System.Windows.Forms.GroupBox()
        Me.btnexport = New System.Windows.Forms.Button()
        Me.cbxml = New System.Windows.Forms.CheckBox()
        Me.cbcsv = New System.Windows.Forms.CheckBox()
        Me.cbexcel = New System.Windows.Forms.CheckBox()
        Me.grpanzeigeds = New System.Windows.Forms.GroupBox()
        Me.rad100 = New System.Windows.Forms.RadioButton()
        Me.radalle = New System.Windows.Forms.RadioButton()
        Me.rad10 = New System.Windows.Forms.RadioButton()
        Me.rad2 = New System.Windows.Forms.RadioButton()
        Me.rad5 = New System.Windows.Forms.RadioButton()
        Me.lblgelesen = New System.Windows.Forms.Label()
        Me.lblberechnet = New System.Windows.Forms.Label()
        Me.Wertefortschritt = New System.Windows.Forms.ProgressBar()
        Me.dgSmaltable2 = New System.Windows.Forms.DataGrid()
        Me.btnausschnitt = New System.Windows.Forms.Button()
        Me.tabChart = New System.Windows.Forms.TabPage()
        Me.grpanzeige = New System.Windows.Forms.GroupBox()
        Me.cbanzeigetag = New System.Windows.Forms.CheckBox()
        Me.cbanzegewoche = New System.Windows.Forms.CheckBox()
        Me.cbanzeigemonat = New System.Windows.Forms.CheckBox()
        Me.cbanzeigegesamt = New System.Windows.Forms.CheckBox()
        Me.GrpAxe2 = New System.Windows.Forms.GroupBox()
        Me.ChcPmppv = New System.Windows.Forms.CheckBox()
        Me.ChcTmod = New System.Windows.Forms.CheckBox()
        Me.ChcTmes = New System.Windows.Forms.CheckBox()
        Me.ChcUmpp = New System.Windows.Forms.CheckBox()
        Me.ChcPmpp = New System.Windows.Forms.CheckBox()
        Me.ChcPtot = New System.Windows.Forms.CheckBox()
        Me.ChcImpp = New System.Windows.Forms.CheckBox()
        Me.ChartImpp = New SysaVo.ChartFX.Chart()
        Me.lblNoDiagram = New System.Windows.Forms.Label()
        Me.tabResultall = New System.Windows.Forms.TabPage()
        Me.dgResultAllTable = New System.Windows.Forms.DataGrid()
        Me.Register = New System.Windows.Forms.TabControl()
        Me.Tabinfo = New System.Windows.Forms.TabPage()
        Me.lblprjdaten = New System.Windows.Forms.Label()
        Me.dgvprojDaten2 = New System.Windows.Forms.DataGridView()
        Me.dgprojDaten = New System.Windows.Forms.DataGrid()
        Me.tabdb = New System.Windows.Forms.TabPage()
        Me.btnModulClear = New System.Windows.Forms.Button()
        Me.gbmodulsuche = New System.Windows.Forms.GroupBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.cbvoc = New System.Windows.Forms.ComboBox()
        Me.cbisc = New System.Windows.Forms.ComboBox()
        Me.cbleistungsuche = New System.Windows.Forms.ComboBox()
        Me.Cbartsuche = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cbhersteller = New System.Windows.Forms.ComboBox()
        Me.lblueberModuldatenbank = New System.Windows.Forms.Label()
        Me.btnpremodul = New System.Windows.Forms.Button()
        Me.btnnextmodul = New System.Windows.Forms.Button()
        Me.pbmodul = New System.Windows.Forms.ProgressBar()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.dgvauswahl = New System.Windows.Forms.DataGridView()
        Me.dgvdb = New System.Windows.Forms.DataGridView()
        Me.dbinverter = New System.Windows.Forms.TabPage()
        Me.dgvInvModul = New System.Windows.Forms.DataGridView()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grpInverterunknown = New System.Windows.Forms.GroupBox()
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.cbBenDefWRnutzen = New System.Windows.Forms.CheckBox()
        Me.grpInvknown = New System.Windows.Forms.GroupBox()
        Me.cbeingangsspannung = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.cbinvLeistung = New System.Windows.Forms.ComboBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.cbinverterhersteller = New System.Windows.Forms.ComboBox()
        Me.btninvClear = New System.Windows.Forms.Button()
        Me.btnpreinverter = New System.Windows.Forms.Button()
        Me.btnnextinverter = New System.Windows.Forms.Button()
        Me.pbinverter = New System.Windows.Forms.ProgressBar()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.dgvinverterauswahl = New System.Windows.Forms.DataGridView()
        Me.dgvinverter = New System.Windows.Forms.DataGridView()
        Me.tabcalc = New System.Windows.Forms.TabPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.grpVerluste = New System.Windows.Forms.GroupBox()
        Me.tboVerlust5 = New System.Windows.Forms.NumericUpDown()
        Me.tboVerlust6 = New System.Windows.Forms.NumericUpDown()
        Me.tboVerlust4 = New System.Windows.Forms.NumericUpDown()
        Me.tboVerlust2 = New System.Windows.Forms.NumericUpDown()
        Me.tboVerlust1 = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.tboVerlustall = New System.Windows.Forms.TextBox()
        Me.lblGesamtVerlust = New System.Windows.Forms.Label()
        Me.lblWRVerluste = New System.Windows.Forms.Label()
        Me.lblKabelVerluste = New System.Windows.Forms.Label()
        Me.lblACVerluste = New System.Windows.Forms.Label()
        Me.lblMissmatching = New System.Windows.Forms.Label()
        Me.lblModultoleranz = New System.Windows.Forms.Label()
        Me.btnprecalc = New System.Windows.Forms.Button()
        Me.Fortschrittsleiste = New System.Windows.Forms.ProgressBar()
        Me.tabResultpart = New System.Windows.Forms.TabPage()
        Me.dgResultPartTable = New System.Windows.Forms.DataGrid()
        Me.TabinsertDB = New System.Windows.Forms.TabPage()
        Me.grpInsertModul = New System.Windows.Forms.GroupBox()
        Me.numinsertModulwidth = New System.Windows.Forms.NumericUpDown()
        Me.numinsertModulleng = New System.Windows.Forms.NumericUpDown()
        Me.numinsertModulcoecurr = New System.Windows.Forms.NumericUpDown()
        Me.numinsertModulcoevolt = New System.Windows.Forms.NumericUpDown()
        Me.numinsertModulvoc = New System.Windows.Forms.NumericUpDown()
        Me.numinsertModulisc = New System.Windows.Forms.NumericUpDown()
        Me.numinsertModulimpp = New System.Windows.Forms.NumericUpDown()
        Me.numinsertModulvmpp = New System.Windows.Forms.NumericUpDown()
        Me.numinsertModulnompower = New System.Windows.Forms.NumericUpDown()
        Me.numinsertModuleff = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblModuleff = New System.Windows.Forms.Label()
        Me.cbModulCellType = New System.Windows.Forms.ComboBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.txtModulName = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnInsertModul = New System.Windows.Forms.Button()
        Me.txtModulManufacturer = New System.Windows.Forms.TextBox()
        Me.grpinsertInverter = New System.Windows.Forms.GroupBox()
        Me.txtInvEff100 = New System.Windows.Forms.NumericUpDown()
        Me.txtInvEff50 = New System.Windows.Forms.NumericUpDown()
        Me.txtInvEff30 = New System.Windows.Forms.NumericUpDown()
        Me.txtInvEff20 = New System.Windows.Forms.NumericUpDown()
        Me.txtInvEff10 = New System.Windows.Forms.NumericUpDown()
        Me.txtInvEff5 = New System.Windows.Forms.NumericUpDown()
        Me.numInvInputV = New System.Windows.Forms.NumericUpDown()
        Me.numInvMppto = New System.Windows.Forms.NumericUpDown()
        Me.numInvMppfrom = New System.Windows.Forms.NumericUpDown()
        Me.numinvnomPower = New System.Windows.Forms.NumericUpDown()
        Me.txtinvname = New System.Windows.Forms.TextBox()
        Me.txtinvhersteller = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblinvmppTo = New System.Windows.Forms.Label()
        Me.lblinvInputVoltage = New System.Windows.Forms.Label()
        Me.lblinveff5 = New System.Windows.Forms.Label()
        Me.lblinveff10 = New System.Windows.Forms.Label()
        Me.lblinveff20 = New System.Windows.Forms.Label()
        Me.lblinveff30 = New System.Windows.Forms.Label()
        Me.lblinveff50 = New System.Windows.Forms.Label()
        Me.lblinveff100 = New System.Windows.Forms.Label()
        Me.lblinvhersteller = New System.Windows.Forms.Label()
        Me.lblinvNomPower = New System.Windows.Forms.Label()
        Me.lblivMppFrom = New System.Windows.Forms.Label()
        Me.lblinvname = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.btnInsertInverter = New System.Windows.Forms.Button()
        Me.tabvergleich = New System.Windows.Forms.TabPage()
        Me.gpvergleich2 = New System.Windows.Forms.GroupBox()
        Me.cbVergleich2pmpp = New System.Windows.Forms.CheckBox()
        Me.cbVergleich2I = New System.Windows.Forms.CheckBox()
        Me.cbVergleich2U = New System.Windows.Forms.CheckBox()
        Me.cbVergleich2Tmes = New System.Windows.Forms.CheckBox()
        Me.cbVergleich2Ptot = New System.Windows.Forms.CheckBox()
        Me.gpvergleich1 = New System.Windows.Forms.GroupBox()
        Me.cbVergleich1Pmpp = New System.Windows.Forms.CheckBox()
        Me.cbVergleich1I = New System.Windows.Forms.CheckBox()
        Me.cbVergleich1U = New System.Windows.Forms.CheckBox()
        Me.cbVergleich1tmes = New System.Windows.Forms.CheckBox()
        Me.cbVergleich1Ptot = New System.Windows.Forms.CheckBox()
        Me.cbvergleich2 = New System.Windows.Forms.ComboBox()
        Me.cbvergleich1 = New System.Windows.Forms.ComboBox()
        Me.btnvergleich2vor = New System.Windows.Forms.Button()
        Me.btnvergleichzurück = New System.Windows.Forms.Button()
        Me.btnvergleich1vor = New System.Windows.Forms.Button()
        Me.btnvergleich1zurück = New System.Windows.Forms.Button()
        Me.chartVergleich2 = New SysaVo.ChartFX.Chart()
        Me.chartVergleich1 = New SysaVo.ChartFX.Chart()
        Me.btnvergleichDatei2 = New System.Windows.Forms.Button()
        Me.btnvergleichDatei1 = New System.Windows.Forms.Button()
        Me.SaveTableDlg = New System.Windows.Forms.SaveFileDialog()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.menProj = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.menProjOff = New System.Windows.Forms.MenuItem()
        Me.menProjSpei = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.menAnz = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.menAnzgesZeit = New System.Windows.Forms.MenuItem()
        Me.menAnzMonat = New System.Windows.Forms.MenuItem()
        Me.menAnzWoche = New System.Windows.Forms.MenuItem()
        Me.menAnzTag = New System.Windows.Forms.MenuItem()
        Me.menOptSpr = New System.Windows.Forms.MenuItem()
        Me.menOptSprEn = New System.Windows.Forms.MenuItem()
        Me.menOptSprDe = New System.Windows.Forms.MenuItem()
        Me.menOptSprEs = New System.Windows.Forms.MenuItem()
        Me.menOptSprIt = New System.Windows.Forms.MenuItem()
        Me.menOptSprFr = New System.Windows.Forms.MenuItem()
        Me.menOptTemp = New System.Windows.Forms.MenuItem()
        Me.menOptTempCels = New System.Windows.Forms.MenuItem()
        Me.MenOptTempFahr = New System.Windows.Forms.MenuItem()
        Me.menoptAufloesung = New System.Windows.Forms.MenuItem()
        Me.menopt1024x768 = New System.Windows.Forms.MenuItem()
        Me.menop1280x800 = New System.Windows.Forms.MenuItem()
        Me.menopt1280x1080 = New System.Windows.Forms.MenuItem()
        Me.menopt1366x768 = New System.Windows.Forms.MenuItem()
        Me.menopt1360x1024 = New System.Windows.Forms.MenuItem()
        Me.menopt1600x900 = New System.Windows.Forms.MenuItem()
        Me.menopt1920x1080 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.menOpt = New System.Windows.Forms.MenuItem()
        Me.menOptReg = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.menKen = New System.Windows.Forms.MenuItem()
        Me.menKenModul = New System.Windows.Forms.MenuItem()
        Me.MenKenWR = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.menoptupdate = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.SaveProjekt = New System.Windows.Forms.SaveFileDialog()
        Me.OpenProjekt = New System.Windows.Forms.OpenFileDialog()
        Me.tmrBerechnung1 = New System.Windows.Forms.Timer(Me.components)
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.CheckBox14 = New System.Windows.Forms.CheckBox()
        Me.CheckBox15 = New System.Windows.Forms.CheckBox()
        Me.CheckBox16 = New System.Windows.Forms.CheckBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Chart1 = New SysaVo.ChartFX.Chart()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.grpsprache = New System.Windows.Forms.GroupBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        CType(Me.status_Programmfortschritt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.status_PVQualität, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.status_PVAufstellung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.status_PVPvorgabe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.status_PVUvorgabe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.status_Zeit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpQualitaet.SuspendLayout()
        Me.grpAufstellung.SuspendLayout()
        Me.tabEingabe.SuspendLayout()
        Me.tabWerte.SuspendLayout()
        Me.grpinvvalue.SuspendLayout()
        Me.grpexportfile.SuspendLayout()
        Me.grpanzeigeds.SuspendLayout()
        CType(Me.dgSmaltable2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabChart.SuspendLayout()
        Me.grpanzeige.SuspendLayout()
        Me.GrpAxe2.SuspendLayout()
        Me.tabResultall.SuspendLayout()
        CType(Me.dgResultAllTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Register.SuspendLayout()
        Me.Tabinfo.SuspendLayout()
        CType(Me.dgvprojDaten2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgprojDaten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabdb.SuspendLayout()
        Me.gbmodulsuche.SuspendLayout()
        CType(Me.dgvauswahl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvdb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dbinverter.SuspendLayout()
        CType(Me.dgvInvModul, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInverterunknown.SuspendLayout()
        Me.grpInvknown.SuspendLayout()
        CType(Me.dgvinverterauswahl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvinverter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabcalc.SuspendLayout()
        Me.grpVerluste.SuspendLayout()
        CType(Me.tboVerlust5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tboVerlust6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tboVerlust4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tboVerlust2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tboVerlust1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabResultpart.SuspendLayout()
        CType(Me.dgResultPartTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabinsertDB.SuspendLayout()
        Me.grpInsertModul.SuspendLayout()
        CType(Me.numinsertModulwidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numinsertModulleng, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numinsertModulcoecurr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numinsertModulcoevolt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numinsertModulvoc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numinsertModulisc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numinsertModulimpp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numinsertModulvmpp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numinsertModulnompower, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numinsertModuleff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpinsertInverter.SuspendLayout()
        CType(Me.txtInvEff100, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvEff50, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvEff30, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvEff20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvEff10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvEff5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numInvInputV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numInvMppto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numInvMppfrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numinvnomPower, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabvergleich.SuspendLayout()
        Me.gpvergleich2.SuspendLayout()
        Me.gpvergleich1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpsprache.SuspendLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtabgelesen
        '
        resources.ApplyResources(Me.txtabgelesen, "txtabgelesen")
        Me.txtabgelesen.Name = "txtabgelesen"
        Me.txtabgelesen.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.status_Programmfortschritt, Me.status_PVQualität, Me.status_PVAufstellung, Me.status_PVPvorgabe, Me.status_PVUvorgabe, Me.status_Zeit})
        Me.txtabgelesen.ShowPanels = True
        '
        'status_Programmfortschritt
        '
        resources.ApplyResources(Me.status_Programmfortschritt, "status_Programmfortschritt")
        '
        'status_PVQualität
        '
        resources.ApplyResources(Me.status_PVQualität, "status_PVQualität")
        '
        'status_PVAufstellung
        '
        resources.ApplyResources(Me.status_PVAufstellung, "status_PVAufstellung")
        '
        'status_PVPvorgabe
        '
        resources.ApplyResources(Me.status_PVPvorgabe, "status_PVPvorgabe")
        '
        'status_PVUvorgabe
        '
        resources.ApplyResources(Me.status_PVUvorgabe, "status_PVUvorgabe")
        '
        'status_Zeit
        '
        resources.ApplyResources(Me.status_Zeit, "status_Zeit")
        '
        'btnFwd
        '
        resources.ApplyResources(Me.btnFwd, "btnFwd")
        Me.btnFwd.Name = "btnFwd"
        Me.alleToolTips.SetToolTip(Me.btnFwd, resources.GetString("btnFwd.ToolTip"))
        '
        'btnRwd
        '
        resources.ApplyResources(Me.btnRwd, "btnRwd")
        Me.btnRwd.Name = "btnRwd"
        Me.alleToolTips.SetToolTip(Me.btnRwd, resources.GetString("btnRwd.ToolTip"))
        '
        'tmrStartLaden
        '
        Me.tmrStartLaden.Interval = 200
        '
        'lblSMesszeitraum
        '
        resources.ApplyResources(Me.lblSMesszeitraum, "lblSMesszeitraum")
        Me.lblSMesszeitraum.Name = "lblSMesszeitraum"
        '
        'lblMesszeitraum
        '
        resources.ApplyResources(Me.lblMesszeitraum, "lblMesszeitraum")
        Me.lblMesszeitraum.Name = "lblMesszeitraum"
        '
        'alleToolTips
        '
        Me.alleToolTips.AutomaticDelay = 300
        Me.alleToolTips.AutoPopDelay = 6000
        Me.alleToolTips.BackColor = System.Drawing.Color.Khaki
        Me.alleToolTips.InitialDelay = 300
        Me.alleToolTips.ReshowDelay = 60
        Me.alleToolTips.ShowAlways = True
        Me.alleToolTips.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'lblStatus_Anzeige
        '
        Me.lblStatus_Anzeige.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblStatus_Anzeige, "lblStatus_Anzeige")
        Me.lblStatus_Anzeige.Name = "lblStatus_Anzeige"
        Me.alleToolTips.SetToolTip(Me.lblStatus_Anzeige, resources.GetString("lblStatus_Anzeige.ToolTip"))
        '
        'btnMesswerte_einlesen
        '
        Me.btnMesswerte_einlesen.BackColor = System.Drawing.Color.Chartreuse
        resources.ApplyResources(Me.btnMesswerte_einlesen, "btnMesswerte_einlesen")
        Me.btnMesswerte_einlesen.Name = "btnMesswerte_einlesen"
        Me.alleToolTips.SetToolTip(Me.btnMesswerte_einlesen, resources.GetString("btnMesswerte_einlesen.ToolTip"))
        Me.btnMesswerte_einlesen.UseVisualStyleBackColor = False
        '
        'btnTablespeichern
        '
        resources.ApplyResources(Me.btnTablespeichern, "btnTablespeichern")
        Me.btnTablespeichern.Name = "btnTablespeichern"
        Me.alleToolTips.SetToolTip(Me.btnTablespeichern, resources.GetString("btnTablespeichern.ToolTip"))
        '
        'btnMeltevo_auslesen
        '
        Me.btnMeltevo_auslesen.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnMeltevo_auslesen, "btnMeltevo_auslesen")
        Me.btnMeltevo_auslesen.Name = "btnMeltevo_auslesen"
        Me.alleToolTips.SetToolTip(Me.btnMeltevo_auslesen, resources.GetString("btnMeltevo_auslesen.ToolTip"))
        Me.btnMeltevo_auslesen.UseVisualStyleBackColor = False
        '
        'btnBerechnung
        '
        resources.ApplyResources(Me.btnBerechnung, "btnBerechnung")
        Me.btnBerechnung.ForeColor = System.Drawing.Color.Black
        Me.btnBerechnung.Name = "btnBerechnung"
        Me.alleToolTips.SetToolTip(Me.btnBerechnung, resources.GetString("btnBerechnung.ToolTip"))
        '
        'GrpQualitaet
        '
        Me.GrpQualitaet.BackColor = System.Drawing.Color.Transparent
        Me.GrpQualitaet.Controls.Add(Me.btnModulanzerweitert)
        Me.GrpQualitaet.Controls.Add(Me.LinkLabel3)
        resources.ApplyResources(Me.GrpQualitaet, "GrpQualitaet")
        Me.GrpQualitaet.Name = "GrpQualitaet"
        Me.GrpQualitaet.TabStop = False
        Me.alleToolTips.SetToolTip(Me.GrpQualitaet, resources.GetString("GrpQualitaet.ToolTip"))
        '
        'btnModulanzerweitert
        '
        resources.ApplyResources(Me.btnModulanzerweitert, "btnModulanzerweitert")
        Me.btnModulanzerweitert.Name = "btnModulanzerweitert"
        Me.btnModulanzerweitert.UseVisualStyleBackColor = True
        '
        'LinkLabel3
        '
        resources.ApplyResources(Me.LinkLabel3, "LinkLabel3")
        Me.LinkLabel3.BackColor = System.Drawing.Color.Transparent
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.TabStop = True
        Me.alleToolTips.SetToolTip(Me.LinkLabel3, resources.GetString("LinkLabel3.ToolTip"))
        '
        'grpAufstellung
        '
        Me.grpAufstellung.BackColor = System.Drawing.Color.Transparent
        Me.grpAufstellung.Controls.Add(Me.radAUFfrei)
        Me.grpAufstellung.Controls.Add(Me.radAUfisoliert)
        Me.grpAufstellung.Controls.Add(Me.radAuf3cmneu)
        resources.ApplyResources(Me.grpAufstellung, "grpAufstellung")
        Me.grpAufstellung.Name = "grpAufstellung"
        Me.grpAufstellung.TabStop = False
        Me.alleToolTips.SetToolTip(Me.grpAufstellung, resources.GetString("grpAufstellung.ToolTip"))
        '
        'radAUFfrei
        '
        resources.ApplyResources(Me.radAUFfrei, "radAUFfrei")
        Me.radAUFfrei.Name = "radAUFfrei"
        Me.alleToolTips.SetToolTip(Me.radAUFfrei, resources.GetString("radAUFfrei.ToolTip"))
        '
        'radAUfisoliert
        '
        Me.radAUfisoliert.Checked = True
        resources.ApplyResources(Me.radAUfisoliert, "radAUfisoliert")
        Me.radAUfisoliert.Name = "radAUfisoliert"
        Me.radAUfisoliert.TabStop = True
        Me.alleToolTips.SetToolTip(Me.radAUfisoliert, resources.GetString("radAUfisoliert.ToolTip"))
        '
        'radAuf3cmneu
        '
        resources.ApplyResources(Me.radAuf3cmneu, "radAuf3cmneu")
        Me.radAuf3cmneu.Name = "radAuf3cmneu"
        '
        'btnFrwd
        '
        resources.ApplyResources(Me.btnFrwd, "btnFrwd")
        Me.btnFrwd.Name = "btnFrwd"
        Me.alleToolTips.SetToolTip(Me.btnFrwd, resources.GetString("btnFrwd.ToolTip"))
        '
        'btnFfwd
        '
        resources.ApplyResources(Me.btnFfwd, "btnFfwd")
        Me.btnFfwd.Name = "btnFfwd"
        Me.alleToolTips.SetToolTip(Me.btnFfwd, resources.GetString("btnFfwd.ToolTip"))
        '
        'btnrwd2
        '
        resources.ApplyResources(Me.btnrwd2, "btnrwd2")
        Me.btnrwd2.Name = "btnrwd2"
        Me.alleToolTips.SetToolTip(Me.btnrwd2, resources.GetString("btnrwd2.ToolTip"))
        '
        'btnfwd2
        '
        resources.ApplyResources(Me.btnfwd2, "btnfwd2")
        Me.btnfwd2.Name = "btnfwd2"
        Me.alleToolTips.SetToolTip(Me.btnfwd2, resources.GetString("btnfwd2.ToolTip"))
        '
        'LinkLabel1
        '
        resources.ApplyResources(Me.LinkLabel1, "LinkLabel1")
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        '
        'tabEingabe
        '
        Me.tabEingabe.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.tabEingabe, "tabEingabe")
        Me.tabEingabe.Controls.Add(Me.btnanlagenueberwachung)
        Me.tabEingabe.Controls.Add(Me.btnnexteingabe)
        Me.tabEingabe.Controls.Add(Me.btnproopen)
        Me.tabEingabe.Controls.Add(Me.pbdateiladen)
        Me.tabEingabe.Controls.Add(Me.btnMeltevo_auslesen)
        Me.tabEingabe.Controls.Add(Me.lblStatus_Anzeige)
        Me.tabEingabe.Controls.Add(Me.btnMesswerte_einlesen)
        Me.tabEingabe.Name = "tabEingabe"
        Me.tabEingabe.UseVisualStyleBackColor = True
        '
        'btnanlagenueberwachung
        '
        resources.ApplyResources(Me.btnanlagenueberwachung, "btnanlagenueberwachung")
        Me.btnanlagenueberwachung.Name = "btnanlagenueberwachung"
        Me.btnanlagenueberwachung.UseVisualStyleBackColor = True
        '
        'btnnexteingabe
        '
        resources.ApplyResources(Me.btnnexteingabe, "btnnexteingabe")
        Me.btnnexteingabe.Name = "btnnexteingabe"
        Me.btnnexteingabe.UseVisualStyleBackColor = True
        '
        'btnproopen
        '
        Me.btnproopen.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.btnproopen, "btnproopen")
        Me.btnproopen.Name = "btnproopen"
        Me.btnproopen.UseVisualStyleBackColor = False
        '
        'pbdateiladen
        '
        resources.ApplyResources(Me.pbdateiladen, "pbdateiladen")
        Me.pbdateiladen.Maximum = 1000
        Me.pbdateiladen.Name = "pbdateiladen"
        '
        'tabWerte
        '
        Me.tabWerte.BackColor = System.Drawing.Color.SeaShell
        resources.ApplyResources(Me.tabWerte, "tabWerte")
        Me.tabWerte.Controls.Add(Me.grpinvvalue)
        Me.tabWerte.Controls.Add(Me.Label7)
        Me.tabWerte.Controls.Add(Me.lblberech)
        Me.tabWerte.Controls.Add(Me.lblgele)
        Me.tabWerte.Controls.Add(Me.Label6)
        Me.tabWerte.Controls.Add(Me.grpexportfile)
        Me.tabWerte.Controls.Add(Me.grpanzeigeds)
        Me.tabWerte.Controls.Add(Me.lblgelesen)
        Me.tabWerte.Controls.Add(Me.lblberechnet)
        Me.tabWerte.Controls.Add(Me.Wertefortschritt)
        Me.tabWerte.Controls.Add(Me.btnTablespeichern)
        Me.tabWerte.Controls.Add(Me.dgSmaltable2)
        Me.tabWerte.Name = "tabWerte"
        Me.tabWerte.UseVisualStyleBackColor = True
        '
        'grpinvvalue
        '
        Me.grpinvvalue.BackColor = System.Drawing.Color.Transparent
        Me.grpinvvalue.Controls.Add(Me.lbllowbesch)
        Me.grpinvvalue.Controls.Add(Me.lblokbesch)
        Me.grpinvvalue.Controls.Add(Me.lblLowtext)
        Me.grpinvvalue.Controls.Add(Me.lblhighbesch)
        Me.grpinvvalue.Controls.Add(Me.lblHightext)
        Me.grpinvvalue.Controls.Add(Me.Lbloktext)
        resources.ApplyResources(Me.grpinvvalue, "grpinvvalue")
        Me.grpinvvalue.Name = "grpinvvalue"
        Me.grpinvvalue.TabStop = False
        '
        'lbllowbesch
        '
        resources.ApplyResources(Me.lbllowbesch, "lbllowbesch")
        Me.lbllowbesch.BackColor = System.Drawing.Color.Transparent
        Me.lbllowbesch.Name = "lbllowbesch"
        '
        'lblokbesch
        '
        resources.ApplyResources(Me.lblokbesch, "lblokbesch")
        Me.lblokbesch.BackColor = System.Drawing.Color.Transparent
        Me.lblokbesch.Name = "lblokbesch"
        '
        'lblLowtext
        '
        resources.ApplyResources(Me.lblLowtext, "lblLowtext")
        Me.lblLowtext.BackColor = System.Drawing.Color.Transparent
        Me.lblLowtext.Name = "lblLowtext"
        '
        'lblhighbesch
        '
        resources.ApplyResources(Me.lblhighbesch, "lblhighbesch")
        Me.lblhighbesch.BackColor = System.Drawing.Color.Transparent
        Me.lblhighbesch.Name = "lblhighbesch"
        '
        'lblHightext
        '
        resources.ApplyResources(Me.lblHightext, "lblHightext")
        Me.lblHightext.BackColor = System.Drawing.Color.Transparent
        Me.lblHightext.Name = "lblHightext"
        '
        'Lbloktext
        '
        resources.ApplyResources(Me.Lbloktext, "Lbloktext")
        Me.Lbloktext.BackColor = System.Drawing.Color.Transparent
        Me.Lbloktext.Name = "Lbloktext"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Name = "Label7"
        '
        'lblberech
        '
        resources.ApplyResources(Me.lblberech, "lblberech")
        Me.lblberech.BackColor = System.Drawing.Color.Transparent
        Me.lblberech.Name = "lblberech"
        '
        'lblgele
        '
        resources.ApplyResources(Me.lblgele, "lblgele")
        Me.lblgele.Name = "lblgele"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Name = "Label6"
        '
        'grpexportfile
        '
        Me.grpexportfile.BackColor = System.Drawing.Color.Transparent
        Me.grpexportfile.Controls.Add(Me.btnexport)
        Me.grpexportfile.Controls.Add(Me.cbxml)
        Me.grpexportfile.Controls.Add(Me.cbcsv)
        Me.grpexportfile.Controls.Add(Me.cbexcel)
        resources.ApplyResources(Me.grpexportfile, "grpexportfile")
        Me.grpexportfile.Name = "grpexportfile"
        Me.grpexportfile.TabStop = False
        '
        'btnexport
        '
        resources.ApplyResources(Me.btnexport, "btnexport")
        Me.btnexport.Name = "btnexport"
        Me.btnexport.UseVisualStyleBackColor = True
        '
        'cbxml
        '
        resources.ApplyResources(Me.cbxml, "cbxml")
        Me.cbxml.Name = "cbxml"
        Me.cbxml.UseVisualStyleBackColor = True
        '
        'cbcsv
        '
        resources.ApplyResources(Me.cbcsv, "cbcsv")
        Me.cbcsv.Name = "cbcsv"
        Me.cbcsv.UseVisualStyleBackColor = True
        '
        'cbexcel
        '
        resources.ApplyResources(Me.cbexcel, "cbexcel")
        Me.cbexcel.Name = "cbexcel"
        Me.cbexcel.UseVisualStyleBackColor = True
        '
        'grpanzeigeds
        '
        Me.grpanzeigeds.BackColor = System.Drawing.Color.Transparent
        Me.grpanzeigeds.Controls.Add(Me.rad100)
        Me.grpanzeigeds.Controls.Add(Me.radalle)
        Me.grpanzeigeds.Controls.Add(Me.rad10)
        Me.grpanzeigeds.Controls.Add(Me.rad2)
        Me.grpanzeigeds.Controls.Add(Me.rad5)
        resources.ApplyResources(Me.grpanzeigeds, "grpanzeigeds")
        Me.grpanzeigeds.Name = "grpanzeigeds"
        Me.grpanzeigeds.TabStop = False
        '
        'rad100
        '
        resources.ApplyResources(Me.rad100, "rad100")
        Me.rad100.Name = "rad100"
        Me.rad100.TabStop = True
        Me.rad100.UseVisualStyleBackColor = True
        '
        'radalle
        '
        resources.ApplyResources(Me.radalle, "radalle")
        Me.radalle.Name = "radalle"
        Me.radalle.TabStop = True
        Me.radalle.UseVisualStyleBackColor = True
        '
        'rad10
        '
        resources.ApplyResources(Me.rad10, "rad10")
        Me.rad10.Name = "rad10"
        Me.rad10.TabStop = True
        Me.rad10.UseVisualStyleBackColor = True
        '
        'rad2
        '
        resources.ApplyResources(Me.rad2, "rad2")
        Me.rad2.Name = "rad2"
        Me.rad2.TabStop = True
        Me.rad2.UseVisualStyleBackColor = True
        '
        'rad5
        '
        resources.ApplyResources(Me.rad5, "rad5")
        Me.rad5.Name = "rad5"
        Me.rad5.TabStop = True
        Me.rad5.UseVisualStyleBackColor = True
        '
        'lblgelesen
        '
        resources.ApplyResources(Me.lblgelesen, "lblgelesen")
        Me.lblgelesen.BackColor = System.Drawing.Color.IndianRed
        Me.lblgelesen.ForeColor = System.Drawing.Color.Red
        Me.lblgelesen.Name = "lblgelesen"
        '
        'lblberechnet
        '
        resources.ApplyResources(Me.lblberechnet, "lblberechnet")
        Me.lblberechnet.BackColor = System.Drawing.Color.Transparent
        Me.lblberechnet.ForeColor = System.Drawing.Color.LightGreen
        Me.lblberechnet.Name = "lblberechnet"
        '
        'Wertefortschritt
        '
        resources.ApplyResources(Me.Wertefortschritt, "Wertefortschritt")
        Me.Wertefortschritt.Name = "Wertefortschritt"
        Me.Wertefortschritt.Step = 20
        '
        'dgSmaltable2
        '
        Me.dgSmaltable2.AllowNavigation = False
        Me.dgSmaltable2.AllowSorting = False
        Me.dgSmaltable2.BackgroundColor = System.Drawing.Color.White
        Me.dgSmaltable2.DataMember = ""
        resources.ApplyResources(Me.dgSmaltable2, "dgSmaltable2")
        Me.dgSmaltable2.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgSmaltable2.Name = "dgSmaltable2"
        Me.dgSmaltable2.ReadOnly = True
        Me.dgSmaltable2.RowHeadersVisible = False
        '
        'btnausschnitt
        '
        resources.ApplyResources(Me.btnausschnitt, "btnausschnitt")
        Me.btnausschnitt.Name = "btnausschnitt"
        Me.btnausschnitt.UseVisualStyleBackColor = True
        '
        'tabChart
        '
        Me.tabChart.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.tabChart, "tabChart")
        Me.tabChart.Controls.Add(Me.grpanzeige)
        Me.tabChart.Controls.Add(Me.GrpAxe2)
        Me.tabChart.Controls.Add(Me.ChartImpp)
        Me.tabChart.Controls.Add(Me.lblNoDiagram)
        Me.tabChart.Name = "tabChart"
        Me.tabChart.UseVisualStyleBackColor = True
        '
        'grpanzeige
        '
        Me.grpanzeige.Controls.Add(Me.cbanzeigetag)
        Me.grpanzeige.Controls.Add(Me.cbanzegewoche)
        Me.grpanzeige.Controls.Add(Me.cbanzeigemonat)
        Me.grpanzeige.Controls.Add(Me.cbanzeigegesamt)
        resources.ApplyResources(Me.grpanzeige, "grpanzeige")
        Me.grpanzeige.Name = "grpanzeige"
        Me.grpanzeige.TabStop = False
        '
        'cbanzeigetag
        '
        resources.ApplyResources(Me.cbanzeigetag, "cbanzeigetag")
        Me.cbanzeigetag.Name = "cbanzeigetag"
        Me.cbanzeigetag.UseVisualStyleBackColor = True
        '
        'cbanzegewoche
        '
        resources.ApplyResources(Me.cbanzegewoche, "cbanzegewoche")
        Me.cbanzegewoche.Name = "cbanzegewoche"
        Me.cbanzegewoche.UseVisualStyleBackColor = True
        '
        'cbanzeigemonat
        '
        resources.ApplyResources(Me.cbanzeigemonat, "cbanzeigemonat")
        Me.cbanzeigemonat.Name = "cbanzeigemonat"
        Me.cbanzeigemonat.UseVisualStyleBackColor = True
        '
        'cbanzeigegesamt
        '
        resources.ApplyResources(Me.cbanzeigegesamt, "cbanzeigegesamt")
        Me.cbanzeigegesamt.Name = "cbanzeigegesamt"
        Me.cbanzeigegesamt.UseVisualStyleBackColor = True
        '
        'GrpAxe2
        '
        Me.GrpAxe2.Controls.Add(Me.ChcPmppv)
        Me.GrpAxe2.Controls.Add(Me.ChcTmod)
        Me.GrpAxe2.Controls.Add(Me.ChcTmes)
        Me.GrpAxe2.Controls.Add(Me.ChcUmpp)
        Me.GrpAxe2.Controls.Add(Me.ChcPmpp)
        Me.GrpAxe2.Controls.Add(Me.ChcPtot)
        Me.GrpAxe2.Controls.Add(Me.ChcImpp)
        Me.GrpAxe2.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.GrpAxe2, "GrpAxe2")
        Me.GrpAxe2.Name = "GrpAxe2"
        Me.GrpAxe2.TabStop = False
        '
        'ChcPmppv
        '
        resources.ApplyResources(Me.ChcPmppv, "ChcPmppv")
        Me.ChcPmppv.AutoCheck = False
        Me.ChcPmppv.Name = "ChcPmppv"
        '
        'ChcTmod
        '
        resources.ApplyResources(Me.ChcTmod, "ChcTmod")
        Me.ChcTmod.AutoCheck = False
        Me.ChcTmod.ForeColor = System.Drawing.Color.Black
        Me.ChcTmod.Name = "ChcTmod"
        '
        'ChcTmes
        '
        resources.ApplyResources(Me.ChcTmes, "ChcTmes")
        Me.ChcTmes.AutoCheck = False
        Me.ChcTmes.Name = "ChcTmes"
        '
        'ChcUmpp
        '
        resources.ApplyResources(Me.ChcUmpp, "ChcUmpp")
        Me.ChcUmpp.AutoCheck = False
        Me.ChcUmpp.Name = "ChcUmpp"
        '
        'ChcPmpp
        '
        resources.ApplyResources(Me.ChcPmpp, "ChcPmpp")
        Me.ChcPmpp.AutoCheck = False
        Me.ChcPmpp.Name = "ChcPmpp"
        '
        'ChcPtot
        '
        resources.ApplyResources(Me.ChcPtot, "ChcPtot")
        Me.ChcPtot.AutoCheck = False
        Me.ChcPtot.Name = "ChcPtot"
        '
        'ChcImpp
        '
        resources.ApplyResources(Me.ChcImpp, "ChcImpp")
        Me.ChcImpp.AutoCheck = False
        Me.ChcImpp.Name = "ChcImpp"
        '
        'ChartImpp
        '
        Me.ChartImpp.BorderEffect = SysaVo.ChartFX.BorderEffect.Raised
        Me.ChartImpp.BorderObject = ImageBorder7
        Me.ChartImpp.DesignTimeData = "..ressourcen\MulltiSeries.txt"
        Me.ChartImpp.Gallery = SysaVo.ChartFX.Gallery.Lines
        resources.ApplyResources(Me.ChartImpp, "ChartImpp")
        Me.ChartImpp.MarkerShape = SysaVo.ChartFX.MarkerShape.Circle
        Me.ChartImpp.MarkerSize = CType(1, Short)
        Me.ChartImpp.Name = "ChartImpp"
        Me.ChartImpp.NSeries = 0
        Me.ChartImpp.NValues = 0
        Me.ChartImpp.SerLegBoxObj.Alignment = SysaVo.ChartFX.ToolAlignment.Spread
        Me.ChartImpp.SerLegBoxObj.Docked = CType((SysaVo.ChartFX.Docked.Bottom Or SysaVo.ChartFX.Docked.HCenter), SysaVo.ChartFX.Docked)
        Me.ChartImpp.SerLegBoxObj.ToolBorder = SysaVo.ChartFX.ToolBorder.Etched
        TitleDockable8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        TitleDockable8.Text = "Chart1"
        Me.ChartImpp.Titles.AddRange(New SysaVo.ChartFX.TitleDockable() {TitleDockable8})
        '
        'lblNoDiagram
        '
        resources.ApplyResources(Me.lblNoDiagram, "lblNoDiagram")
        Me.lblNoDiagram.Name = "lblNoDiagram"
        '
        'tabResultall
        '
        Me.tabResultall.BackColor = System.Drawing.Color.SeaShell
        resources.ApplyResources(Me.tabResultall, "tabResultall")
        Me.tabResultall.Controls.Add(Me.dgResultAllTable)
        Me.tabResultall.Name = "tabResultall"
        Me.tabResultall.UseVisualStyleBackColor = True
        '
        'dgResultAllTable
        '
        Me.dgResultAllTable.AllowNavigation = False
        Me.dgResultAllTable.BackgroundColor = System.Drawing.Color.White
        Me.dgResultAllTable.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.dgResultAllTable, "dgResultAllTable")
        Me.dgResultAllTable.DataMember = ""
        Me.dgResultAllTable.HeaderFont = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgResultAllTable.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgResultAllTable.Name = "dgResultAllTable"
        Me.dgResultAllTable.PreferredRowHeight = 30
        '
        'Register
        '
        Me.Register.Controls.Add(Me.tabEingabe)
        Me.Register.Controls.Add(Me.Tabinfo)
        Me.Register.Controls.Add(Me.tabdb)
        Me.Register.Controls.Add(Me.dbinverter)
        Me.Register.Controls.Add(Me.tabcalc)
        Me.Register.Controls.Add(Me.tabWerte)
        Me.Register.Controls.Add(Me.tabChart)
        Me.Register.Controls.Add(Me.tabResultpart)
        Me.Register.Controls.Add(Me.tabResultall)
        Me.Register.Controls.Add(Me.TabinsertDB)
        Me.Register.Controls.Add(Me.tabvergleich)
        Me.Register.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        resources.ApplyResources(Me.Register, "Register")
        Me.Register.Name = "Register"
        Me.Register.SelectedIndex = 0
        Me.Register.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        '
        'Tabinfo
        '
        Me.Tabinfo.BackColor = System.Drawing.Color.SeaShell
        resources.ApplyResources(Me.Tabinfo, "Tabinfo")
        Me.Tabinfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tabinfo.Controls.Add(Me.lblprjdaten)
        Me.Tabinfo.Controls.Add(Me.dgvprojDaten2)
        Me.Tabinfo.Controls.Add(Me.dgprojDaten)
        Me.Tabinfo.Name = "Tabinfo"
        Me.Tabinfo.UseVisualStyleBackColor = True
        '
        'lblprjdaten
        '
        resources.ApplyResources(Me.lblprjdaten, "lblprjdaten")
        Me.lblprjdaten.BackColor = System.Drawing.Color.Transparent
        Me.lblprjdaten.Name = "lblprjdaten"
        '
        'dgvprojDaten2
        '
        Me.dgvprojDaten2.AllowUserToAddRows = False
        Me.dgvprojDaten2.AllowUserToDeleteRows = False
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvprojDaten2.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle13
        Me.dgvprojDaten2.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.dgvprojDaten2.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.dgvprojDaten2.BackgroundColor = System.Drawing.Color.White
        Me.dgvprojDaten2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvprojDaten2.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvprojDaten2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.dgvprojDaten2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvprojDaten2.GridColor = System.Drawing.Color.White
        resources.ApplyResources(Me.dgvprojDaten2, "dgvprojDaten2")
        Me.dgvprojDaten2.Name = "dgvprojDaten2"
        Me.dgvprojDaten2.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        '
        'dgprojDaten
        '
        Me.dgprojDaten.AllowNavigation = False
        Me.dgprojDaten.AllowSorting = False
        Me.dgprojDaten.AlternatingBackColor = System.Drawing.Color.Gainsboro
        Me.dgprojDaten.BackColor = System.Drawing.Color.Sienna
        Me.dgprojDaten.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dgprojDaten.CaptionBackColor = System.Drawing.Color.DarkSlateBlue
        resources.ApplyResources(Me.dgprojDaten, "dgprojDaten")
        Me.dgprojDaten.CaptionForeColor = System.Drawing.Color.White
        Me.dgprojDaten.DataMember = ""
        Me.dgprojDaten.FlatMode = True
        Me.dgprojDaten.ForeColor = System.Drawing.Color.Black
        Me.dgprojDaten.GridLineColor = System.Drawing.Color.White
        Me.dgprojDaten.HeaderBackColor = System.Drawing.Color.DarkGray
        Me.dgprojDaten.HeaderForeColor = System.Drawing.Color.Black
        Me.dgprojDaten.LinkColor = System.Drawing.Color.DarkSlateBlue
        Me.dgprojDaten.Name = "dgprojDaten"
        Me.dgprojDaten.ParentRowsBackColor = System.Drawing.Color.Black
        Me.dgprojDaten.ParentRowsForeColor = System.Drawing.Color.White
        Me.dgprojDaten.PreferredColumnWidth = 0
        Me.dgprojDaten.PreferredRowHeight = 30
        Me.dgprojDaten.RowHeaderWidth = 30
        Me.dgprojDaten.SelectionBackColor = System.Drawing.Color.DarkSlateBlue
        Me.dgprojDaten.SelectionForeColor = System.Drawing.Color.White
        '
        'tabdb
        '
        Me.tabdb.BackColor = System.Drawing.Color.SeaShell
        resources.ApplyResources(Me.tabdb, "tabdb")
        Me.tabdb.Controls.Add(Me.LinkLabel1)
        Me.tabdb.Controls.Add(Me.btnausschnitt)
        Me.tabdb.Controls.Add(Me.btnModulClear)
        Me.tabdb.Controls.Add(Me.gbmodulsuche)
        Me.tabdb.Controls.Add(Me.lblueberModuldatenbank)
        Me.tabdb.Controls.Add(Me.GrpQualitaet)
        Me.tabdb.Controls.Add(Me.btnpremodul)
        Me.tabdb.Controls.Add(Me.btnnextmodul)
        Me.tabdb.Controls.Add(Me.pbmodul)
        Me.tabdb.Controls.Add(Me.Label25)
        Me.tabdb.Controls.Add(Me.Label24)
        Me.tabdb.Controls.Add(Me.dgvauswahl)
        Me.tabdb.Controls.Add(Me.dgvdb)
        Me.tabdb.Name = "tabdb"
        Me.tabdb.UseVisualStyleBackColor = True
        '
        'btnModulClear
        '
        resources.ApplyResources(Me.btnModulClear, "btnModulClear")
        Me.btnModulClear.Name = "btnModulClear"
        Me.btnModulClear.UseVisualStyleBackColor = True
        '
        'gbmodulsuche
        '
        Me.gbmodulsuche.BackColor = System.Drawing.Color.Transparent
        Me.gbmodulsuche.Controls.Add(Me.Label42)
        Me.gbmodulsuche.Controls.Add(Me.Label41)
        Me.gbmodulsuche.Controls.Add(Me.cbvoc)
        Me.gbmodulsuche.Controls.Add(Me.cbisc)
        Me.gbmodulsuche.Controls.Add(Me.cbleistungsuche)
        Me.gbmodulsuche.Controls.Add(Me.Cbartsuche)
        Me.gbmodulsuche.Controls.Add(Me.Label36)
        Me.gbmodulsuche.Controls.Add(Me.Label35)
        Me.gbmodulsuche.Controls.Add(Me.Label22)
        Me.gbmodulsuche.Controls.Add(Me.cbhersteller)
        resources.ApplyResources(Me.gbmodulsuche, "gbmodulsuche")
        Me.gbmodulsuche.Name = "gbmodulsuche"
        Me.gbmodulsuche.TabStop = False
        '
        'Label42
        '
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.Name = "Label42"
        '
        'Label41
        '
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.Name = "Label41"
        '
        'cbvoc
        '
        Me.cbvoc.FormattingEnabled = True
        Me.cbvoc.Items.AddRange(New Object() {resources.GetString("cbvoc.Items"), resources.GetString("cbvoc.Items1"), resources.GetString("cbvoc.Items2"), resources.GetString("cbvoc.Items3"), resources.GetString("cbvoc.Items4"), resources.GetString("cbvoc.Items5"), resources.GetString("cbvoc.Items6"), resources.GetString("cbvoc.Items7"), resources.GetString("cbvoc.Items8"), resources.GetString("cbvoc.Items9"), resources.GetString("cbvoc.Items10"), resources.GetString("cbvoc.Items11"), resources.GetString("cbvoc.Items12"), resources.GetString("cbvoc.Items13"), resources.GetString("cbvoc.Items14"), resources.GetString("cbvoc.Items15")})
        resources.ApplyResources(Me.cbvoc, "cbvoc")
        Me.cbvoc.Name = "cbvoc"
        '
        'cbisc
        '
        Me.cbisc.FormattingEnabled = True
        Me.cbisc.Items.AddRange(New Object() {resources.GetString("cbisc.Items"), resources.GetString("cbisc.Items1"), resources.GetString("cbisc.Items2"), resources.GetString("cbisc.Items3"), resources.GetString("cbisc.Items4"), resources.GetString("cbisc.Items5"), resources.GetString("cbisc.Items6"), resources.GetString("cbisc.Items7"), resources.GetString("cbisc.Items8"), resources.GetString("cbisc.Items9"), resources.GetString("cbisc.Items10"), resources.GetString("cbisc.Items11"), resources.GetString("cbisc.Items12"), resources.GetString("cbisc.Items13"), resources.GetString("cbisc.Items14"), resources.GetString("cbisc.Items15"), resources.GetString("cbisc.Items16"), resources.GetString("cbisc.Items17"), resources.GetString("cbisc.Items18"), resources.GetString("cbisc.Items19")})
        resources.ApplyResources(Me.cbisc, "cbisc")
        Me.cbisc.Name = "cbisc"
        '
        'cbleistungsuche
        '
        Me.cbleistungsuche.FormattingEnabled = True
        Me.cbleistungsuche.Items.AddRange(New Object() {resources.GetString("cbleistungsuche.Items"), resources.GetString("cbleistungsuche.Items1"), resources.GetString("cbleistungsuche.Items2"), resources.GetString("cbleistungsuche.Items3"), resources.GetString("cbleistungsuche.Items4"), resources.GetString("cbleistungsuche.Items5"), resources.GetString("cbleistungsuche.Items6"), resources.GetString("cbleistungsuche.Items7"), resources.GetString("cbleistungsuche.Items8"), resources.GetString("cbleistungsuche.Items9"), resources.GetString("cbleistungsuche.Items10"), resources.GetString("cbleistungsuche.Items11"), resources.GetString("cbleistungsuche.Items12"), resources.GetString("cbleistungsuche.Items13"), resources.GetString("cbleistungsuche.Items14"), resources.GetString("cbleistungsuche.Items15"), resources.GetString("cbleistungsuche.Items16"), resources.GetString("cbleistungsuche.Items17"), resources.GetString("cbleistungsuche.Items18")})
        resources.ApplyResources(Me.cbleistungsuche, "cbleistungsuche")
        Me.cbleistungsuche.Name = "cbleistungsuche"
        '
        'Cbartsuche
        '
        Me.Cbartsuche.FormattingEnabled = True
        Me.Cbartsuche.Items.AddRange(New Object() {resources.GetString("Cbartsuche.Items"), resources.GetString("Cbartsuche.Items1"), resources.GetString("Cbartsuche.Items2"), resources.GetString("Cbartsuche.Items3"), resources.GetString("Cbartsuche.Items4"), resources.GetString("Cbartsuche.Items5"), resources.GetString("Cbartsuche.Items6"), resources.GetString("Cbartsuche.Items7"), resources.GetString("Cbartsuche.Items8"), resources.GetString("Cbartsuche.Items9"), resources.GetString("Cbartsuche.Items10"), resources.GetString("Cbartsuche.Items11"), resources.GetString("Cbartsuche.Items12"), resources.GetString("Cbartsuche.Items13"), resources.GetString("Cbartsuche.Items14"), resources.GetString("Cbartsuche.Items15"), resources.GetString("Cbartsuche.Items16"), resources.GetString("Cbartsuche.Items17"), resources.GetString("Cbartsuche.Items18")})
        resources.ApplyResources(Me.Cbartsuche, "Cbartsuche")
        Me.Cbartsuche.Name = "Cbartsuche"
        '
        'Label36
        '
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.Name = "Label36"
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'cbhersteller
        '
        Me.cbhersteller.FormattingEnabled = True
        resources.ApplyResources(Me.cbhersteller, "cbhersteller")
        Me.cbhersteller.Name = "cbhersteller"
        Me.cbhersteller.Sorted = True
        '
        'lblueberModuldatenbank
        '
        resources.ApplyResources(Me.lblueberModuldatenbank, "lblueberModuldatenbank")
        Me.lblueberModuldatenbank.BackColor = System.Drawing.Color.Transparent
        Me.lblueberModuldatenbank.Name = "lblueberModuldatenbank"
        '
        'btnpremodul
        '
        resources.ApplyResources(Me.btnpremodul, "btnpremodul")
        Me.btnpremodul.Name = "btnpremodul"
        Me.btnpremodul.UseVisualStyleBackColor = True
        '
        'btnnextmodul
        '
        resources.ApplyResources(Me.btnnextmodul, "btnnextmodul")
        Me.btnnextmodul.Name = "btnnextmodul"
        Me.btnnextmodul.UseVisualStyleBackColor = True
        '
        'pbmodul
        '
        Me.pbmodul.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.pbmodul, "pbmodul")
        Me.pbmodul.Name = "pbmodul"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Name = "Label25"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Name = "Label24"
        '
        'dgvauswahl
        '
        Me.dgvauswahl.AllowUserToAddRows = False
        Me.dgvauswahl.AllowUserToDeleteRows = False
        Me.dgvauswahl.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dgvauswahl, "dgvauswahl")
        Me.dgvauswahl.MultiSelect = False
        Me.dgvauswahl.Name = "dgvauswahl"
        Me.dgvauswahl.ReadOnly = True
        Me.dgvauswahl.ShowEditingIcon = False
        '
        'dgvdb
        '
        Me.dgvdb.AllowUserToAddRows = False
        Me.dgvdb.AllowUserToDeleteRows = False
        Me.dgvdb.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvdb.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvdb.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dgvdb, "dgvdb")
        Me.dgvdb.Name = "dgvdb"
        Me.dgvdb.ReadOnly = True
        '
        'dbinverter
        '
        Me.dbinverter.BackColor = System.Drawing.Color.SeaShell
        resources.ApplyResources(Me.dbinverter, "dbinverter")
        Me.dbinverter.Controls.Add(Me.dgvInvModul)
        Me.dbinverter.Controls.Add(Me.Label4)
        Me.dbinverter.Controls.Add(Me.grpInverterunknown)
        Me.dbinverter.Controls.Add(Me.grpInvknown)
        Me.dbinverter.Controls.Add(Me.btninvClear)
        Me.dbinverter.Controls.Add(Me.btnpreinverter)
        Me.dbinverter.Controls.Add(Me.btnnextinverter)
        Me.dbinverter.Controls.Add(Me.pbinverter)
        Me.dbinverter.Controls.Add(Me.Label28)
        Me.dbinverter.Controls.Add(Me.Label26)
        Me.dbinverter.Controls.Add(Me.dgvinverterauswahl)
        Me.dbinverter.Controls.Add(Me.dgvinverter)
        Me.dbinverter.Name = "dbinverter"
        Me.dbinverter.UseVisualStyleBackColor = True
        '
        'dgvInvModul
        '
        Me.dgvInvModul.AllowUserToAddRows = False
        Me.dgvInvModul.AllowUserToDeleteRows = False
        Me.dgvInvModul.BackgroundColor = System.Drawing.Color.White
        Me.dgvInvModul.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dgvInvModul, "dgvInvModul")
        Me.dgvInvModul.Name = "dgvInvModul"
        Me.dgvInvModul.ReadOnly = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Name = "Label4"
        '
        'grpInverterunknown
        '
        Me.grpInverterunknown.BackColor = System.Drawing.Color.Transparent
        Me.grpInverterunknown.Controls.Add(Me.LinkLabel4)
        Me.grpInverterunknown.Controls.Add(Me.LinkLabel2)
        Me.grpInverterunknown.Controls.Add(Me.cbBenDefWRnutzen)
        resources.ApplyResources(Me.grpInverterunknown, "grpInverterunknown")
        Me.grpInverterunknown.Name = "grpInverterunknown"
        Me.grpInverterunknown.TabStop = False
        '
        'LinkLabel4
        '
        resources.ApplyResources(Me.LinkLabel4, "LinkLabel4")
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Tag = "Help for create Inverter curve"
        '
        'LinkLabel2
        '
        resources.ApplyResources(Me.LinkLabel2, "LinkLabel2")
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.TabStop = True
        '
        'cbBenDefWRnutzen
        '
        resources.ApplyResources(Me.cbBenDefWRnutzen, "cbBenDefWRnutzen")
        Me.cbBenDefWRnutzen.Name = "cbBenDefWRnutzen"
        '
        'grpInvknown
        '
        Me.grpInvknown.BackColor = System.Drawing.Color.Transparent
        Me.grpInvknown.Controls.Add(Me.cbeingangsspannung)
        Me.grpInvknown.Controls.Add(Me.Label44)
        Me.grpInvknown.Controls.Add(Me.cbinvLeistung)
        Me.grpInvknown.Controls.Add(Me.Label38)
        Me.grpInvknown.Controls.Add(Me.Label23)
        Me.grpInvknown.Controls.Add(Me.cbinverterhersteller)
        resources.ApplyResources(Me.grpInvknown, "grpInvknown")
        Me.grpInvknown.Name = "grpInvknown"
        Me.grpInvknown.TabStop = False
        '
        'cbeingangsspannung
        '
        Me.cbeingangsspannung.FormattingEnabled = True
        Me.cbeingangsspannung.Items.AddRange(New Object() {resources.GetString("cbeingangsspannung.Items"), resources.GetString("cbeingangsspannung.Items1"), resources.GetString("cbeingangsspannung.Items2"), resources.GetString("cbeingangsspannung.Items3"), resources.GetString("cbeingangsspannung.Items4"), resources.GetString("cbeingangsspannung.Items5"), resources.GetString("cbeingangsspannung.Items6"), resources.GetString("cbeingangsspannung.Items7"), resources.GetString("cbeingangsspannung.Items8"), resources.GetString("cbeingangsspannung.Items9"), resources.GetString("cbeingangsspannung.Items10"), resources.GetString("cbeingangsspannung.Items11"), resources.GetString("cbeingangsspannung.Items12"), resources.GetString("cbeingangsspannung.Items13"), resources.GetString("cbeingangsspannung.Items14"), resources.GetString("cbeingangsspannung.Items15"), resources.GetString("cbeingangsspannung.Items16"), resources.GetString("cbeingangsspannung.Items17"), resources.GetString("cbeingangsspannung.Items18"), resources.GetString("cbeingangsspannung.Items19"), resources.GetString("cbeingangsspannung.Items20"), resources.GetString("cbeingangsspannung.Items21"), resources.GetString("cbeingangsspannung.Items22"), resources.GetString("cbeingangsspannung.Items23"), resources.GetString("cbeingangsspannung.Items24"), resources.GetString("cbeingangsspannung.Items25"), resources.GetString("cbeingangsspannung.Items26"), resources.GetString("cbeingangsspannung.Items27"), resources.GetString("cbeingangsspannung.Items28"), resources.GetString("cbeingangsspannung.Items29"), resources.GetString("cbeingangsspannung.Items30"), resources.GetString("cbeingangsspannung.Items31"), resources.GetString("cbeingangsspannung.Items32"), resources.GetString("cbeingangsspannung.Items33")})
        resources.ApplyResources(Me.cbeingangsspannung, "cbeingangsspannung")
        Me.cbeingangsspannung.Name = "cbeingangsspannung"
        '
        'Label44
        '
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.Name = "Label44"
        '
        'cbinvLeistung
        '
        Me.cbinvLeistung.FormattingEnabled = True
        Me.cbinvLeistung.Items.AddRange(New Object() {resources.GetString("cbinvLeistung.Items"), resources.GetString("cbinvLeistung.Items1"), resources.GetString("cbinvLeistung.Items2"), resources.GetString("cbinvLeistung.Items3"), resources.GetString("cbinvLeistung.Items4"), resources.GetString("cbinvLeistung.Items5"), resources.GetString("cbinvLeistung.Items6"), resources.GetString("cbinvLeistung.Items7"), resources.GetString("cbinvLeistung.Items8"), resources.GetString("cbinvLeistung.Items9"), resources.GetString("cbinvLeistung.Items10"), resources.GetString("cbinvLeistung.Items11"), resources.GetString("cbinvLeistung.Items12"), resources.GetString("cbinvLeistung.Items13"), resources.GetString("cbinvLeistung.Items14"), resources.GetString("cbinvLeistung.Items15"), resources.GetString("cbinvLeistung.Items16"), resources.GetString("cbinvLeistung.Items17"), resources.GetString("cbinvLeistung.Items18")})
        resources.ApplyResources(Me.cbinvLeistung, "cbinvLeistung")
        Me.cbinvLeistung.Name = "cbinvLeistung"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'cbinverterhersteller
        '
        Me.cbinverterhersteller.FormattingEnabled = True
        resources.ApplyResources(Me.cbinverterhersteller, "cbinverterhersteller")
        Me.cbinverterhersteller.Name = "cbinverterhersteller"
        Me.cbinverterhersteller.Sorted = True
        '
        'btninvClear
        '
        resources.ApplyResources(Me.btninvClear, "btninvClear")
        Me.btninvClear.Name = "btninvClear"
        Me.btninvClear.UseVisualStyleBackColor = True
        '
        'btnpreinverter
        '
        resources.ApplyResources(Me.btnpreinverter, "btnpreinverter")
        Me.btnpreinverter.Name = "btnpreinverter"
        Me.btnpreinverter.UseVisualStyleBackColor = True
        '
        'btnnextinverter
        '
        resources.ApplyResources(Me.btnnextinverter, "btnnextinverter")
        Me.btnnextinverter.Name = "btnnextinverter"
        Me.btnnextinverter.UseVisualStyleBackColor = True
        '
        'pbinverter
        '
        resources.ApplyResources(Me.pbinverter, "pbinverter")
        Me.pbinverter.Name = "pbinverter"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Name = "Label28"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Name = "Label26"
        '
        'dgvinverterauswahl
        '
        Me.dgvinverterauswahl.AllowUserToAddRows = False
        Me.dgvinverterauswahl.AllowUserToDeleteRows = False
        Me.dgvinverterauswahl.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dgvinverterauswahl, "dgvinverterauswahl")
        Me.dgvinverterauswahl.Name = "dgvinverterauswahl"
        Me.dgvinverterauswahl.ReadOnly = True
        '
        'dgvinverter
        '
        Me.dgvinverter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dgvinverter, "dgvinverter")
        Me.dgvinverter.Name = "dgvinverter"
        Me.dgvinverter.ReadOnly = True
        '
        'tabcalc
        '
        Me.tabcalc.BackColor = System.Drawing.Color.SeaShell
        resources.ApplyResources(Me.tabcalc, "tabcalc")
        Me.tabcalc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabcalc.Controls.Add(Me.Label5)
        Me.tabcalc.Controls.Add(Me.grpAufstellung)
        Me.tabcalc.Controls.Add(Me.grpVerluste)
        Me.tabcalc.Controls.Add(Me.btnprecalc)
        Me.tabcalc.Controls.Add(Me.Fortschrittsleiste)
        Me.tabcalc.Controls.Add(Me.btnBerechnung)
        Me.tabcalc.Name = "tabcalc"
        Me.tabcalc.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Name = "Label5"
        '
        'grpVerluste
        '
        Me.grpVerluste.BackColor = System.Drawing.Color.Transparent
        Me.grpVerluste.Controls.Add(Me.tboVerlust5)
        Me.grpVerluste.Controls.Add(Me.tboVerlust6)
        Me.grpVerluste.Controls.Add(Me.tboVerlust4)
        Me.grpVerluste.Controls.Add(Me.tboVerlust2)
        Me.grpVerluste.Controls.Add(Me.tboVerlust1)
        Me.grpVerluste.Controls.Add(Me.Label20)
        Me.grpVerluste.Controls.Add(Me.Label19)
        Me.grpVerluste.Controls.Add(Me.Label18)
        Me.grpVerluste.Controls.Add(Me.Label17)
        Me.grpVerluste.Controls.Add(Me.Label16)
        Me.grpVerluste.Controls.Add(Me.Label14)
        Me.grpVerluste.Controls.Add(Me.tboVerlustall)
        Me.grpVerluste.Controls.Add(Me.lblGesamtVerlust)
        Me.grpVerluste.Controls.Add(Me.lblWRVerluste)
        Me.grpVerluste.Controls.Add(Me.lblKabelVerluste)
        Me.grpVerluste.Controls.Add(Me.lblACVerluste)
        Me.grpVerluste.Controls.Add(Me.lblMissmatching)
        Me.grpVerluste.Controls.Add(Me.lblModultoleranz)
        resources.ApplyResources(Me.grpVerluste, "grpVerluste")
        Me.grpVerluste.Name = "grpVerluste"
        Me.grpVerluste.TabStop = False
        '
        'tboVerlust5
        '
        Me.tboVerlust5.DecimalPlaces = 2
        Me.tboVerlust5.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        resources.ApplyResources(Me.tboVerlust5, "tboVerlust5")
        Me.tboVerlust5.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.tboVerlust5.Name = "tboVerlust5"
        '
        'tboVerlust6
        '
        Me.tboVerlust6.DecimalPlaces = 2
        Me.tboVerlust6.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        resources.ApplyResources(Me.tboVerlust6, "tboVerlust6")
        Me.tboVerlust6.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.tboVerlust6.Name = "tboVerlust6"
        '
        'tboVerlust4
        '
        Me.tboVerlust4.DecimalPlaces = 2
        Me.tboVerlust4.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        resources.ApplyResources(Me.tboVerlust4, "tboVerlust4")
        Me.tboVerlust4.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.tboVerlust4.Name = "tboVerlust4"
        '
        'tboVerlust2
        '
        Me.tboVerlust2.DecimalPlaces = 2
        Me.tboVerlust2.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        resources.ApplyResources(Me.tboVerlust2, "tboVerlust2")
        Me.tboVerlust2.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.tboVerlust2.Name = "tboVerlust2"
        '
        'tboVerlust1
        '
        Me.tboVerlust1.DecimalPlaces = 2
        Me.tboVerlust1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        resources.ApplyResources(Me.tboVerlust1, "tboVerlust1")
        Me.tboVerlust1.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.tboVerlust1.Name = "tboVerlust1"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'tboVerlustall
        '
        resources.ApplyResources(Me.tboVerlustall, "tboVerlustall")
        Me.tboVerlustall.Name = "tboVerlustall"
        Me.tboVerlustall.ReadOnly = True
        '
        'lblGesamtVerlust
        '
        resources.ApplyResources(Me.lblGesamtVerlust, "lblGesamtVerlust")
        Me.lblGesamtVerlust.Name = "lblGesamtVerlust"
        '
        'lblWRVerluste
        '
        resources.ApplyResources(Me.lblWRVerluste, "lblWRVerluste")
        Me.lblWRVerluste.Name = "lblWRVerluste"
        '
        'lblKabelVerluste
        '
        resources.ApplyResources(Me.lblKabelVerluste, "lblKabelVerluste")
        Me.lblKabelVerluste.Name = "lblKabelVerluste"
        '
        'lblACVerluste
        '
        resources.ApplyResources(Me.lblACVerluste, "lblACVerluste")
        Me.lblACVerluste.Name = "lblACVerluste"
        '
        'lblMissmatching
        '
        resources.ApplyResources(Me.lblMissmatching, "lblMissmatching")
        Me.lblMissmatching.Name = "lblMissmatching"
        '
        'lblModultoleranz
        '
        resources.ApplyResources(Me.lblModultoleranz, "lblModultoleranz")
        Me.lblModultoleranz.Name = "lblModultoleranz"
        '
        'btnprecalc
        '
        resources.ApplyResources(Me.btnprecalc, "btnprecalc")
        Me.btnprecalc.Name = "btnprecalc"
        Me.btnprecalc.UseVisualStyleBackColor = True
        '
        'Fortschrittsleiste
        '
        resources.ApplyResources(Me.Fortschrittsleiste, "Fortschrittsleiste")
        Me.Fortschrittsleiste.Maximum = 101
        Me.Fortschrittsleiste.Name = "Fortschrittsleiste"
        Me.Fortschrittsleiste.Step = 1
        '
        'tabResultpart
        '
        Me.tabResultpart.BackColor = System.Drawing.Color.SeaShell
        resources.ApplyResources(Me.tabResultpart, "tabResultpart")
        Me.tabResultpart.Controls.Add(Me.dgResultPartTable)
        Me.tabResultpart.Name = "tabResultpart"
        Me.tabResultpart.UseVisualStyleBackColor = True
        '
        'dgResultPartTable
        '
        Me.dgResultPartTable.AllowNavigation = False
        Me.dgResultPartTable.BackgroundColor = System.Drawing.Color.White
        Me.dgResultPartTable.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.dgResultPartTable, "dgResultPartTable")
        Me.dgResultPartTable.DataMember = ""
        Me.dgResultPartTable.HeaderFont = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgResultPartTable.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgResultPartTable.Name = "dgResultPartTable"
        Me.dgResultPartTable.PreferredRowHeight = 30
        '
        'TabinsertDB
        '
        Me.TabinsertDB.BackColor = System.Drawing.Color.SeaShell
        resources.ApplyResources(Me.TabinsertDB, "TabinsertDB")
        Me.TabinsertDB.Controls.Add(Me.grpInsertModul)
        Me.TabinsertDB.Controls.Add(Me.grpinsertInverter)
        Me.TabinsertDB.Name = "TabinsertDB"
        Me.TabinsertDB.UseVisualStyleBackColor = True
        '
        'grpInsertModul
        '
        Me.grpInsertModul.BackColor = System.Drawing.Color.Transparent
        Me.grpInsertModul.Controls.Add(Me.numinsertModulwidth)
        Me.grpInsertModul.Controls.Add(Me.numinsertModulleng)
        Me.grpInsertModul.Controls.Add(Me.numinsertModulcoecurr)
        Me.grpInsertModul.Controls.Add(Me.numinsertModulcoevolt)
        Me.grpInsertModul.Controls.Add(Me.numinsertModulvoc)
        Me.grpInsertModul.Controls.Add(Me.numinsertModulisc)
        Me.grpInsertModul.Controls.Add(Me.numinsertModulimpp)
        Me.grpInsertModul.Controls.Add(Me.numinsertModulvmpp)
        Me.grpInsertModul.Controls.Add(Me.numinsertModulnompower)
        Me.grpInsertModul.Controls.Add(Me.numinsertModuleff)
        Me.grpInsertModul.Controls.Add(Me.Label2)
        Me.grpInsertModul.Controls.Add(Me.lblModuleff)
        Me.grpInsertModul.Controls.Add(Me.cbModulCellType)
        Me.grpInsertModul.Controls.Add(Me.Label71)
        Me.grpInsertModul.Controls.Add(Me.Label70)
        Me.grpInsertModul.Controls.Add(Me.Label69)
        Me.grpInsertModul.Controls.Add(Me.Label68)
        Me.grpInsertModul.Controls.Add(Me.Label67)
        Me.grpInsertModul.Controls.Add(Me.Label66)
        Me.grpInsertModul.Controls.Add(Me.Label65)
        Me.grpInsertModul.Controls.Add(Me.Label64)
        Me.grpInsertModul.Controls.Add(Me.Label63)
        Me.grpInsertModul.Controls.Add(Me.Label62)
        Me.grpInsertModul.Controls.Add(Me.Label61)
        Me.grpInsertModul.Controls.Add(Me.Label59)
        Me.grpInsertModul.Controls.Add(Me.txtModulName)
        Me.grpInsertModul.Controls.Add(Me.Button2)
        Me.grpInsertModul.Controls.Add(Me.btnInsertModul)
        Me.grpInsertModul.Controls.Add(Me.txtModulManufacturer)
        resources.ApplyResources(Me.grpInsertModul, "grpInsertModul")
        Me.grpInsertModul.Name = "grpInsertModul"
        Me.grpInsertModul.TabStop = False
        '
        'numinsertModulwidth
        '
        Me.numinsertModulwidth.DecimalPlaces = 2
        Me.numinsertModulwidth.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numinsertModulwidth, "numinsertModulwidth")
        Me.numinsertModulwidth.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numinsertModulwidth.Name = "numinsertModulwidth"
        '
        'numinsertModulleng
        '
        Me.numinsertModulleng.DecimalPlaces = 2
        Me.numinsertModulleng.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numinsertModulleng, "numinsertModulleng")
        Me.numinsertModulleng.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numinsertModulleng.Name = "numinsertModulleng"
        '
        'numinsertModulcoecurr
        '
        Me.numinsertModulcoecurr.DecimalPlaces = 4
        Me.numinsertModulcoecurr.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numinsertModulcoecurr, "numinsertModulcoecurr")
        Me.numinsertModulcoecurr.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numinsertModulcoecurr.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.numinsertModulcoecurr.Name = "numinsertModulcoecurr"
        '
        'numinsertModulcoevolt
        '
        Me.numinsertModulcoevolt.DecimalPlaces = 4
        Me.numinsertModulcoevolt.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numinsertModulcoevolt, "numinsertModulcoevolt")
        Me.numinsertModulcoevolt.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numinsertModulcoevolt.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.numinsertModulcoevolt.Name = "numinsertModulcoevolt"
        '
        'numinsertModulvoc
        '
        Me.numinsertModulvoc.DecimalPlaces = 2
        Me.numinsertModulvoc.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numinsertModulvoc, "numinsertModulvoc")
        Me.numinsertModulvoc.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numinsertModulvoc.Name = "numinsertModulvoc"
        '
        'numinsertModulisc
        '
        Me.numinsertModulisc.DecimalPlaces = 2
        Me.numinsertModulisc.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numinsertModulisc, "numinsertModulisc")
        Me.numinsertModulisc.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numinsertModulisc.Name = "numinsertModulisc"
        '
        'numinsertModulimpp
        '
        Me.numinsertModulimpp.DecimalPlaces = 2
        Me.numinsertModulimpp.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numinsertModulimpp, "numinsertModulimpp")
        Me.numinsertModulimpp.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numinsertModulimpp.Name = "numinsertModulimpp"
        '
        'numinsertModulvmpp
        '
        Me.numinsertModulvmpp.DecimalPlaces = 2
        Me.numinsertModulvmpp.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numinsertModulvmpp, "numinsertModulvmpp")
        Me.numinsertModulvmpp.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numinsertModulvmpp.Name = "numinsertModulvmpp"
        '
        'numinsertModulnompower
        '
        Me.numinsertModulnompower.DecimalPlaces = 2
        Me.numinsertModulnompower.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numinsertModulnompower, "numinsertModulnompower")
        Me.numinsertModulnompower.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numinsertModulnompower.Name = "numinsertModulnompower"
        '
        'numinsertModuleff
        '
        Me.numinsertModuleff.DecimalPlaces = 2
        Me.numinsertModuleff.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numinsertModuleff, "numinsertModuleff")
        Me.numinsertModuleff.Name = "numinsertModuleff"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Name = "Label2"
        '
        'lblModuleff
        '
        resources.ApplyResources(Me.lblModuleff, "lblModuleff")
        Me.lblModuleff.BackColor = System.Drawing.Color.Transparent
        Me.lblModuleff.Name = "lblModuleff"
        '
        'cbModulCellType
        '
        Me.cbModulCellType.FormattingEnabled = True
        Me.cbModulCellType.Items.AddRange(New Object() {resources.GetString("cbModulCellType.Items"), resources.GetString("cbModulCellType.Items1"), resources.GetString("cbModulCellType.Items2"), resources.GetString("cbModulCellType.Items3"), resources.GetString("cbModulCellType.Items4"), resources.GetString("cbModulCellType.Items5"), resources.GetString("cbModulCellType.Items6"), resources.GetString("cbModulCellType.Items7"), resources.GetString("cbModulCellType.Items8"), resources.GetString("cbModulCellType.Items9"), resources.GetString("cbModulCellType.Items10"), resources.GetString("cbModulCellType.Items11"), resources.GetString("cbModulCellType.Items12"), resources.GetString("cbModulCellType.Items13"), resources.GetString("cbModulCellType.Items14"), resources.GetString("cbModulCellType.Items15"), resources.GetString("cbModulCellType.Items16"), resources.GetString("cbModulCellType.Items17"), resources.GetString("cbModulCellType.Items18")})
        resources.ApplyResources(Me.cbModulCellType, "cbModulCellType")
        Me.cbModulCellType.Name = "cbModulCellType"
        '
        'Label71
        '
        resources.ApplyResources(Me.Label71, "Label71")
        Me.Label71.BackColor = System.Drawing.Color.Transparent
        Me.Label71.Name = "Label71"
        '
        'Label70
        '
        resources.ApplyResources(Me.Label70, "Label70")
        Me.Label70.BackColor = System.Drawing.Color.Transparent
        Me.Label70.Name = "Label70"
        '
        'Label69
        '
        resources.ApplyResources(Me.Label69, "Label69")
        Me.Label69.BackColor = System.Drawing.Color.Transparent
        Me.Label69.Name = "Label69"
        '
        'Label68
        '
        resources.ApplyResources(Me.Label68, "Label68")
        Me.Label68.BackColor = System.Drawing.Color.Transparent
        Me.Label68.Name = "Label68"
        '
        'Label67
        '
        resources.ApplyResources(Me.Label67, "Label67")
        Me.Label67.BackColor = System.Drawing.Color.Transparent
        Me.Label67.Name = "Label67"
        '
        'Label66
        '
        resources.ApplyResources(Me.Label66, "Label66")
        Me.Label66.BackColor = System.Drawing.Color.Transparent
        Me.Label66.Name = "Label66"
        '
        'Label65
        '
        resources.ApplyResources(Me.Label65, "Label65")
        Me.Label65.BackColor = System.Drawing.Color.Transparent
        Me.Label65.Name = "Label65"
        '
        'Label64
        '
        resources.ApplyResources(Me.Label64, "Label64")
        Me.Label64.BackColor = System.Drawing.Color.Transparent
        Me.Label64.Name = "Label64"
        '
        'Label63
        '
        resources.ApplyResources(Me.Label63, "Label63")
        Me.Label63.BackColor = System.Drawing.Color.Transparent
        Me.Label63.Name = "Label63"
        '
        'Label62
        '
        resources.ApplyResources(Me.Label62, "Label62")
        Me.Label62.BackColor = System.Drawing.Color.Transparent
        Me.Label62.Name = "Label62"
        '
        'Label61
        '
        resources.ApplyResources(Me.Label61, "Label61")
        Me.Label61.BackColor = System.Drawing.Color.Transparent
        Me.Label61.Name = "Label61"
        '
        'Label59
        '
        resources.ApplyResources(Me.Label59, "Label59")
        Me.Label59.BackColor = System.Drawing.Color.Transparent
        Me.Label59.Name = "Label59"
        '
        'txtModulName
        '
        resources.ApplyResources(Me.txtModulName, "txtModulName")
        Me.txtModulName.Name = "txtModulName"
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Gray
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'btnInsertModul
        '
        Me.btnInsertModul.BackColor = System.Drawing.Color.Gray
        resources.ApplyResources(Me.btnInsertModul, "btnInsertModul")
        Me.btnInsertModul.Name = "btnInsertModul"
        Me.btnInsertModul.UseVisualStyleBackColor = False
        '
        'txtModulManufacturer
        '
        resources.ApplyResources(Me.txtModulManufacturer, "txtModulManufacturer")
        Me.txtModulManufacturer.Name = "txtModulManufacturer"
        '
        'grpinsertInverter
        '
        Me.grpinsertInverter.BackColor = System.Drawing.Color.Transparent
        Me.grpinsertInverter.Controls.Add(Me.txtInvEff100)
        Me.grpinsertInverter.Controls.Add(Me.txtInvEff50)
        Me.grpinsertInverter.Controls.Add(Me.txtInvEff30)
        Me.grpinsertInverter.Controls.Add(Me.txtInvEff20)
        Me.grpinsertInverter.Controls.Add(Me.txtInvEff10)
        Me.grpinsertInverter.Controls.Add(Me.txtInvEff5)
        Me.grpinsertInverter.Controls.Add(Me.numInvInputV)
        Me.grpinsertInverter.Controls.Add(Me.numInvMppto)
        Me.grpinsertInverter.Controls.Add(Me.numInvMppfrom)
        Me.grpinsertInverter.Controls.Add(Me.numinvnomPower)
        Me.grpinsertInverter.Controls.Add(Me.txtinvname)
        Me.grpinsertInverter.Controls.Add(Me.txtinvhersteller)
        Me.grpinsertInverter.Controls.Add(Me.Label1)
        Me.grpinsertInverter.Controls.Add(Me.lblinvmppTo)
        Me.grpinsertInverter.Controls.Add(Me.lblinvInputVoltage)
        Me.grpinsertInverter.Controls.Add(Me.lblinveff5)
        Me.grpinsertInverter.Controls.Add(Me.lblinveff10)
        Me.grpinsertInverter.Controls.Add(Me.lblinveff20)
        Me.grpinsertInverter.Controls.Add(Me.lblinveff30)
        Me.grpinsertInverter.Controls.Add(Me.lblinveff50)
        Me.grpinsertInverter.Controls.Add(Me.lblinveff100)
        Me.grpinsertInverter.Controls.Add(Me.lblinvhersteller)
        Me.grpinsertInverter.Controls.Add(Me.lblinvNomPower)
        Me.grpinsertInverter.Controls.Add(Me.lblivMppFrom)
        Me.grpinsertInverter.Controls.Add(Me.lblinvname)
        Me.grpinsertInverter.Controls.Add(Me.Button4)
        Me.grpinsertInverter.Controls.Add(Me.btnInsertInverter)
        resources.ApplyResources(Me.grpinsertInverter, "grpinsertInverter")
        Me.grpinsertInverter.Name = "grpinsertInverter"
        Me.grpinsertInverter.TabStop = False
        '
        'txtInvEff100
        '
        Me.txtInvEff100.DecimalPlaces = 2
        Me.txtInvEff100.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.txtInvEff100, "txtInvEff100")
        Me.txtInvEff100.Name = "txtInvEff100"
        '
        'txtInvEff50
        '
        Me.txtInvEff50.DecimalPlaces = 2
        Me.txtInvEff50.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.txtInvEff50, "txtInvEff50")
        Me.txtInvEff50.Name = "txtInvEff50"
        '
        'txtInvEff30
        '
        Me.txtInvEff30.DecimalPlaces = 2
        Me.txtInvEff30.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.txtInvEff30, "txtInvEff30")
        Me.txtInvEff30.Name = "txtInvEff30"
        '
        'txtInvEff20
        '
        Me.txtInvEff20.DecimalPlaces = 2
        Me.txtInvEff20.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.txtInvEff20, "txtInvEff20")
        Me.txtInvEff20.Name = "txtInvEff20"
        '
        'txtInvEff10
        '
        Me.txtInvEff10.DecimalPlaces = 2
        Me.txtInvEff10.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.txtInvEff10, "txtInvEff10")
        Me.txtInvEff10.Name = "txtInvEff10"
        '
        'txtInvEff5
        '
        Me.txtInvEff5.DecimalPlaces = 2
        Me.txtInvEff5.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.txtInvEff5, "txtInvEff5")
        Me.txtInvEff5.Name = "txtInvEff5"
        '
        'numInvInputV
        '
        Me.numInvInputV.DecimalPlaces = 2
        Me.numInvInputV.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numInvInputV, "numInvInputV")
        Me.numInvInputV.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numInvInputV.Name = "numInvInputV"
        '
        'numInvMppto
        '
        Me.numInvMppto.DecimalPlaces = 2
        Me.numInvMppto.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numInvMppto, "numInvMppto")
        Me.numInvMppto.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numInvMppto.Name = "numInvMppto"
        '
        'numInvMppfrom
        '
        Me.numInvMppfrom.DecimalPlaces = 2
        Me.numInvMppfrom.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numInvMppfrom, "numInvMppfrom")
        Me.numInvMppfrom.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numInvMppfrom.Name = "numInvMppfrom"
        '
        'numinvnomPower
        '
        Me.numinvnomPower.DecimalPlaces = 2
        Me.numinvnomPower.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numinvnomPower, "numinvnomPower")
        Me.numinvnomPower.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numinvnomPower.Name = "numinvnomPower"
        '
        'txtinvname
        '
        resources.ApplyResources(Me.txtinvname, "txtinvname")
        Me.txtinvname.Name = "txtinvname"
        '
        'txtinvhersteller
        '
        resources.ApplyResources(Me.txtinvhersteller, "txtinvhersteller")
        Me.txtinvhersteller.Name = "txtinvhersteller"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Name = "Label1"
        '
        'lblinvmppTo
        '
        resources.ApplyResources(Me.lblinvmppTo, "lblinvmppTo")
        Me.lblinvmppTo.BackColor = System.Drawing.Color.Transparent
        Me.lblinvmppTo.Name = "lblinvmppTo"
        '
        'lblinvInputVoltage
        '
        resources.ApplyResources(Me.lblinvInputVoltage, "lblinvInputVoltage")
        Me.lblinvInputVoltage.BackColor = System.Drawing.Color.Transparent
        Me.lblinvInputVoltage.Name = "lblinvInputVoltage"
        '
        'lblinveff5
        '
        resources.ApplyResources(Me.lblinveff5, "lblinveff5")
        Me.lblinveff5.BackColor = System.Drawing.Color.Transparent
        Me.lblinveff5.Name = "lblinveff5"
        '
        'lblinveff10
        '
        resources.ApplyResources(Me.lblinveff10, "lblinveff10")
        Me.lblinveff10.BackColor = System.Drawing.Color.Transparent
        Me.lblinveff10.Name = "lblinveff10"
        '
        'lblinveff20
        '
        resources.ApplyResources(Me.lblinveff20, "lblinveff20")
        Me.lblinveff20.BackColor = System.Drawing.Color.Transparent
        Me.lblinveff20.Name = "lblinveff20"
        '
        'lblinveff30
        '
        resources.ApplyResources(Me.lblinveff30, "lblinveff30")
        Me.lblinveff30.BackColor = System.Drawing.Color.Transparent
        Me.lblinveff30.Name = "lblinveff30"
        '
        'lblinveff50
        '
        resources.ApplyResources(Me.lblinveff50, "lblinveff50")
        Me.lblinveff50.BackColor = System.Drawing.Color.Transparent
        Me.lblinveff50.Name = "lblinveff50"
        '
        'lblinveff100
        '
        resources.ApplyResources(Me.lblinveff100, "lblinveff100")
        Me.lblinveff100.BackColor = System.Drawing.Color.Transparent
        Me.lblinveff100.Name = "lblinveff100"
        '
        'lblinvhersteller
        '
        resources.ApplyResources(Me.lblinvhersteller, "lblinvhersteller")
        Me.lblinvhersteller.BackColor = System.Drawing.Color.Transparent
        Me.lblinvhersteller.Name = "lblinvhersteller"
        '
        'lblinvNomPower
        '
        resources.ApplyResources(Me.lblinvNomPower, "lblinvNomPower")
        Me.lblinvNomPower.BackColor = System.Drawing.Color.Transparent
        Me.lblinvNomPower.Name = "lblinvNomPower"
        '
        'lblivMppFrom
        '
        resources.ApplyResources(Me.lblivMppFrom, "lblivMppFrom")
        Me.lblivMppFrom.BackColor = System.Drawing.Color.Transparent
        Me.lblivMppFrom.Name = "lblivMppFrom"
        '
        'lblinvname
        '
        resources.ApplyResources(Me.lblinvname, "lblinvname")
        Me.lblinvname.BackColor = System.Drawing.Color.Transparent
        Me.lblinvname.Name = "lblinvname"
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.Gray
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.Name = "Button4"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'btnInsertInverter
        '
        Me.btnInsertInverter.BackColor = System.Drawing.Color.Gray
        resources.ApplyResources(Me.btnInsertInverter, "btnInsertInverter")
        Me.btnInsertInverter.Name = "btnInsertInverter"
        Me.btnInsertInverter.UseVisualStyleBackColor = False
        '
        'tabvergleich
        '
        Me.tabvergleich.BackColor = System.Drawing.Color.SeaShell
        resources.ApplyResources(Me.tabvergleich, "tabvergleich")
        Me.tabvergleich.Controls.Add(Me.gpvergleich2)
        Me.tabvergleich.Controls.Add(Me.gpvergleich1)
        Me.tabvergleich.Controls.Add(Me.cbvergleich2)
        Me.tabvergleich.Controls.Add(Me.cbvergleich1)
        Me.tabvergleich.Controls.Add(Me.btnvergleich2vor)
        Me.tabvergleich.Controls.Add(Me.btnvergleichzurück)
        Me.tabvergleich.Controls.Add(Me.btnvergleich1vor)
        Me.tabvergleich.Controls.Add(Me.btnvergleich1zurück)
        Me.tabvergleich.Controls.Add(Me.chartVergleich2)
        Me.tabvergleich.Controls.Add(Me.chartVergleich1)
        Me.tabvergleich.Controls.Add(Me.btnvergleichDatei2)
        Me.tabvergleich.Controls.Add(Me.btnvergleichDatei1)
        Me.tabvergleich.Name = "tabvergleich"
        Me.tabvergleich.UseVisualStyleBackColor = True
        '
        'gpvergleich2
        '
        Me.gpvergleich2.BackColor = System.Drawing.Color.Transparent
        Me.gpvergleich2.Controls.Add(Me.cbVergleich2pmpp)
        Me.gpvergleich2.Controls.Add(Me.cbVergleich2I)
        Me.gpvergleich2.Controls.Add(Me.cbVergleich2U)
        Me.gpvergleich2.Controls.Add(Me.cbVergleich2Tmes)
        Me.gpvergleich2.Controls.Add(Me.cbVergleich2Ptot)
        resources.ApplyResources(Me.gpvergleich2, "gpvergleich2")
        Me.gpvergleich2.Name = "gpvergleich2"
        Me.gpvergleich2.TabStop = False
        '
        'cbVergleich2pmpp
        '
        resources.ApplyResources(Me.cbVergleich2pmpp, "cbVergleich2pmpp")
        Me.cbVergleich2pmpp.Name = "cbVergleich2pmpp"
        Me.cbVergleich2pmpp.UseVisualStyleBackColor = True
        '
        'cbVergleich2I
        '
        resources.ApplyResources(Me.cbVergleich2I, "cbVergleich2I")
        Me.cbVergleich2I.Name = "cbVergleich2I"
        Me.cbVergleich2I.UseVisualStyleBackColor = True
        '
        'cbVergleich2U
        '
        resources.ApplyResources(Me.cbVergleich2U, "cbVergleich2U")
        Me.cbVergleich2U.Name = "cbVergleich2U"
        Me.cbVergleich2U.UseVisualStyleBackColor = True
        '
        'cbVergleich2Tmes
        '
        resources.ApplyResources(Me.cbVergleich2Tmes, "cbVergleich2Tmes")
        Me.cbVergleich2Tmes.Name = "cbVergleich2Tmes"
        Me.cbVergleich2Tmes.UseVisualStyleBackColor = True
        '
        'cbVergleich2Ptot
        '
        resources.ApplyResources(Me.cbVergleich2Ptot, "cbVergleich2Ptot")
        Me.cbVergleich2Ptot.Name = "cbVergleich2Ptot"
        Me.cbVergleich2Ptot.UseVisualStyleBackColor = True
        '
        'gpvergleich1
        '
        Me.gpvergleich1.BackColor = System.Drawing.Color.Transparent
        Me.gpvergleich1.Controls.Add(Me.cbVergleich1Pmpp)
        Me.gpvergleich1.Controls.Add(Me.cbVergleich1I)
        Me.gpvergleich1.Controls.Add(Me.cbVergleich1U)
        Me.gpvergleich1.Controls.Add(Me.cbVergleich1tmes)
        Me.gpvergleich1.Controls.Add(Me.cbVergleich1Ptot)
        resources.ApplyResources(Me.gpvergleich1, "gpvergleich1")
        Me.gpvergleich1.Name = "gpvergleich1"
        Me.gpvergleich1.TabStop = False
        '
        'cbVergleich1Pmpp
        '
        resources.ApplyResources(Me.cbVergleich1Pmpp, "cbVergleich1Pmpp")
        Me.cbVergleich1Pmpp.Name = "cbVergleich1Pmpp"
        Me.cbVergleich1Pmpp.UseVisualStyleBackColor = True
        '
        'cbVergleich1I
        '
        resources.ApplyResources(Me.cbVergleich1I, "cbVergleich1I")
        Me.cbVergleich1I.Name = "cbVergleich1I"
        Me.cbVergleich1I.UseVisualStyleBackColor = True
        '
        'cbVergleich1U
        '
        resources.ApplyResources(Me.cbVergleich1U, "cbVergleich1U")
        Me.cbVergleich1U.Name = "cbVergleich1U"
        Me.cbVergleich1U.UseVisualStyleBackColor = True
        '
        'cbVergleich1tmes
        '
        resources.ApplyResources(Me.cbVergleich1tmes, "cbVergleich1tmes")
        Me.cbVergleich1tmes.Name = "cbVergleich1tmes"
        Me.cbVergleich1tmes.UseVisualStyleBackColor = True
        '
        'cbVergleich1Ptot
        '
        resources.ApplyResources(Me.cbVergleich1Ptot, "cbVergleich1Ptot")
        Me.cbVergleich1Ptot.Name = "cbVergleich1Ptot"
        Me.cbVergleich1Ptot.UseVisualStyleBackColor = True
        '
        'cbvergleich2
        '
        Me.cbvergleich2.FormattingEnabled = True
        resources.ApplyResources(Me.cbvergleich2, "cbvergleich2")
        Me.cbvergleich2.Name = "cbvergleich2"
        '
        'cbvergleich1
        '
        Me.cbvergleich1.FormattingEnabled = True
        resources.ApplyResources(Me.cbvergleich1, "cbvergleich1")
        Me.cbvergleich1.Name = "cbvergleich1"
        '
        'btnvergleich2vor
        '
        resources.ApplyResources(Me.btnvergleich2vor, "btnvergleich2vor")
        Me.btnvergleich2vor.Name = "btnvergleich2vor"
        Me.btnvergleich2vor.UseVisualStyleBackColor = True
        '
        'btnvergleichzurück
        '
        resources.ApplyResources(Me.btnvergleichzurück, "btnvergleichzurück")
        Me.btnvergleichzurück.Name = "btnvergleichzurück"
        Me.btnvergleichzurück.UseVisualStyleBackColor = True
        '
        'btnvergleich1vor
        '
        resources.ApplyResources(Me.btnvergleich1vor, "btnvergleich1vor")
        Me.btnvergleich1vor.Name = "btnvergleich1vor"
        Me.btnvergleich1vor.UseVisualStyleBackColor = True
        '
        'btnvergleich1zurück
        '
        resources.ApplyResources(Me.btnvergleich1zurück, "btnvergleich1zurück")
        Me.btnvergleich1zurück.Name = "btnvergleich1zurück"
        Me.btnvergleich1zurück.UseVisualStyleBackColor = True
        '
        'chartVergleich2
        '
        resources.ApplyResources(Me.chartVergleich2, "chartVergleich2")
        Me.chartVergleich2.BorderEffect = SysaVo.ChartFX.BorderEffect.Raised
        Me.chartVergleich2.Name = "chartVergleich2"
        Me.chartVergleich2.NSeries = 0
        Me.chartVergleich2.NValues = 0
        Me.chartVergleich2.Titles.AddRange(New SysaVo.ChartFX.TitleDockable() {TitleDockable3})
        '
        'chartVergleich1
        '
        resources.ApplyResources(Me.chartVergleich1, "chartVergleich1")
        Me.chartVergleich1.BorderEffect = SysaVo.ChartFX.BorderEffect.Raised
        Me.chartVergleich1.Name = "chartVergleich1"
        Me.chartVergleich1.NSeries = 0
        Me.chartVergleich1.NValues = 0
        Me.chartVergleich1.Titles.AddRange(New SysaVo.ChartFX.TitleDockable() {TitleDockable4})
        '
        'btnvergleichDatei2
        '
        resources.ApplyResources(Me.btnvergleichDatei2, "btnvergleichDatei2")
        Me.btnvergleichDatei2.Name = "btnvergleichDatei2"
        Me.btnvergleichDatei2.UseVisualStyleBackColor = True
        '
        'btnvergleichDatei1
        '
        resources.ApplyResources(Me.btnvergleichDatei1, "btnvergleichDatei1")
        Me.btnvergleichDatei1.Name = "btnvergleichDatei1"
        Me.btnvergleichDatei1.UseVisualStyleBackColor = True
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menProj, Me.menAnz, Me.menOpt, Me.menKen, Me.MenuItem7, Me.MenuItem8, Me.MenuItem1})
        '
        'menProj
        '
        Me.menProj.Index = 0
        Me.menProj.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem14, Me.menProjOff, Me.menProjSpei, Me.MenuItem13, Me.MenuItem12})
        resources.ApplyResources(Me.menProj, "menProj")
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 0
        resources.ApplyResources(Me.MenuItem14, "MenuItem14")
        '
        'menProjOff
        '
        Me.menProjOff.Index = 1
        resources.ApplyResources(Me.menProjOff, "menProjOff")
        '
        'menProjSpei
        '
        Me.menProjSpei.Index = 2
        resources.ApplyResources(Me.menProjSpei, "menProjSpei")
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 3
        resources.ApplyResources(Me.MenuItem13, "MenuItem13")
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 4
        resources.ApplyResources(Me.MenuItem12, "MenuItem12")
        '
        'menAnz
        '
        Me.menAnz.Index = 1
        Me.menAnz.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem16, Me.menOptSpr, Me.menOptTemp, Me.menoptAufloesung, Me.MenuItem2})
        Me.menAnz.RadioCheck = True
        resources.ApplyResources(Me.menAnz, "menAnz")
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 0
        Me.MenuItem16.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menAnzgesZeit, Me.menAnzMonat, Me.menAnzWoche, Me.menAnzTag})
        resources.ApplyResources(Me.MenuItem16, "MenuItem16")
        '
        'menAnzgesZeit
        '
        Me.menAnzgesZeit.Checked = True
        Me.menAnzgesZeit.Index = 0
        Me.menAnzgesZeit.RadioCheck = True
        resources.ApplyResources(Me.menAnzgesZeit, "menAnzgesZeit")
        '
        'menAnzMonat
        '
        Me.menAnzMonat.Index = 1
        Me.menAnzMonat.RadioCheck = True
        resources.ApplyResources(Me.menAnzMonat, "menAnzMonat")
        '
        'menAnzWoche
        '
        Me.menAnzWoche.Index = 2
        Me.menAnzWoche.RadioCheck = True
        resources.ApplyResources(Me.menAnzWoche, "menAnzWoche")
        '
        'menAnzTag
        '
        Me.menAnzTag.Index = 3
        Me.menAnzTag.RadioCheck = True
        resources.ApplyResources(Me.menAnzTag, "menAnzTag")
        '
        'menOptSpr
        '
        Me.menOptSpr.Index = 1
        Me.menOptSpr.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menOptSprEn, Me.menOptSprDe, Me.menOptSprEs, Me.menOptSprIt, Me.menOptSprFr})
        resources.ApplyResources(Me.menOptSpr, "menOptSpr")
        '
        'menOptSprEn
        '
        Me.menOptSprEn.Index = 0
        Me.menOptSprEn.RadioCheck = True
        resources.ApplyResources(Me.menOptSprEn, "menOptSprEn")
        '
        'menOptSprDe
        '
        Me.menOptSprDe.Index = 1
        Me.menOptSprDe.RadioCheck = True
        resources.ApplyResources(Me.menOptSprDe, "menOptSprDe")
        '
        'menOptSprEs
        '
        Me.menOptSprEs.Index = 2
        Me.menOptSprEs.RadioCheck = True
        resources.ApplyResources(Me.menOptSprEs, "menOptSprEs")
        '
        'menOptSprIt
        '
        Me.menOptSprIt.Index = 3
        Me.menOptSprIt.RadioCheck = True
        resources.ApplyResources(Me.menOptSprIt, "menOptSprIt")
        '
        'menOptSprFr
        '
        Me.menOptSprFr.Index = 4
        Me.menOptSprFr.RadioCheck = True
        resources.ApplyResources(Me.menOptSprFr, "menOptSprFr")
        '
        'menOptTemp
        '
        Me.menOptTemp.Index = 2
        Me.menOptTemp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menOptTempCels, Me.MenOptTempFahr})
        resources.ApplyResources(Me.menOptTemp, "menOptTemp")
        '
        'menOptTempCels
        '
        Me.menOptTempCels.Checked = True
        Me.menOptTempCels.Index = 0
        Me.menOptTempCels.RadioCheck = True
        resources.ApplyResources(Me.menOptTempCels, "menOptTempCels")
        '
        'MenOptTempFahr
        '
        Me.MenOptTempFahr.Index = 1
        Me.MenOptTempFahr.RadioCheck = True
        resources.ApplyResources(Me.MenOptTempFahr, "MenOptTempFahr")
        '
        'menoptAufloesung
        '
        Me.menoptAufloesung.Index = 3
        Me.menoptAufloesung.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menopt1024x768, Me.menop1280x800, Me.menopt1280x1080, Me.menopt1366x768, Me.menopt1360x1024, Me.menopt1600x900, Me.menopt1920x1080})
        resources.ApplyResources(Me.menoptAufloesung, "menoptAufloesung")
        '
        'menopt1024x768
        '
        Me.menopt1024x768.Index = 0
        resources.ApplyResources(Me.menopt1024x768, "menopt1024x768")
        '
        'menop1280x800
        '
        Me.menop1280x800.Index = 1
        resources.ApplyResources(Me.menop1280x800, "menop1280x800")
        '
        'menopt1280x1080
        '
        Me.menopt1280x1080.Index = 2
        resources.ApplyResources(Me.menopt1280x1080, "menopt1280x1080")
        '
        'menopt1366x768
        '
        Me.menopt1366x768.Index = 3
        resources.ApplyResources(Me.menopt1366x768, "menopt1366x768")
        '
        'menopt1360x1024
        '
        Me.menopt1360x1024.Index = 4
        resources.ApplyResources(Me.menopt1360x1024, "menopt1360x1024")
        '
        'menopt1600x900
        '
        Me.menopt1600x900.Index = 5
        resources.ApplyResources(Me.menopt1600x900, "menopt1600x900")
        '
        'menopt1920x1080
        '
        Me.menopt1920x1080.Index = 6
        resources.ApplyResources(Me.menopt1920x1080, "menopt1920x1080")
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 4
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem9, Me.MenuItem17})
        resources.ApplyResources(Me.MenuItem2, "MenuItem2")
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 0
        resources.ApplyResources(Me.MenuItem9, "MenuItem9")
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 1
        resources.ApplyResources(Me.MenuItem17, "MenuItem17")
        '
        'menOpt
        '
        Me.menOpt.Index = 2
        Me.menOpt.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menOptReg, Me.MenuItem11})
        resources.ApplyResources(Me.menOpt, "menOpt")
        '
        'menOptReg
        '
        Me.menOptReg.Index = 0
        resources.ApplyResources(Me.menOptReg, "menOptReg")
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 1
        resources.ApplyResources(Me.MenuItem11, "MenuItem11")
        '
        'menKen
        '
        Me.menKen.Index = 3
        Me.menKen.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menKenModul, Me.MenKenWR})
        resources.ApplyResources(Me.menKen, "menKen")
        '
        'menKenModul
        '
        Me.menKenModul.Index = 0
        resources.ApplyResources(Me.menKenModul, "menKenModul")
        '
        'MenKenWR
        '
        Me.MenKenWR.Index = 1
        resources.ApplyResources(Me.MenKenWR, "MenKenWR")
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 4
        resources.ApplyResources(Me.MenuItem7, "MenuItem7")
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 5
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem6, Me.MenuItem4, Me.MenuItem3, Me.MenuItem10, Me.menoptupdate})
        resources.ApplyResources(Me.MenuItem8, "MenuItem8")
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 0
        resources.ApplyResources(Me.MenuItem6, "MenuItem6")
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        resources.ApplyResources(Me.MenuItem4, "MenuItem4")
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        resources.ApplyResources(Me.MenuItem3, "MenuItem3")
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 3
        resources.ApplyResources(Me.MenuItem10, "MenuItem10")
        '
        'menoptupdate
        '
        Me.menoptupdate.Index = 4
        resources.ApplyResources(Me.menoptupdate, "menoptupdate")
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 6
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        '
        'CheckBox9
        '
        resources.ApplyResources(Me.CheckBox9, "CheckBox9")
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'CheckBox10
        '
        resources.ApplyResources(Me.CheckBox10, "CheckBox10")
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox11
        '
        resources.ApplyResources(Me.CheckBox11, "CheckBox11")
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'CheckBox12
        '
        resources.ApplyResources(Me.CheckBox12, "CheckBox12")
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.UseVisualStyleBackColor = True
        '
        'CheckBox13
        '
        resources.ApplyResources(Me.CheckBox13, "CheckBox13")
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.UseVisualStyleBackColor = True
        '
        'CheckBox14
        '
        resources.ApplyResources(Me.CheckBox14, "CheckBox14")
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.UseVisualStyleBackColor = True
        '
        'CheckBox15
        '
        resources.ApplyResources(Me.CheckBox15, "CheckBox15")
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.UseVisualStyleBackColor = True
        '
        'CheckBox16
        '
        resources.ApplyResources(Me.CheckBox16, "CheckBox16")
        Me.CheckBox16.Name = "CheckBox16"
        Me.CheckBox16.UseVisualStyleBackColor = True
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.Name = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.Name = "Label33"
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.Name = "Label34"
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        '
        'PrintDocument1
        '
        Me.PrintDocument1.DocumentName = ""
        '
        'Chart1
        '
        Me.Chart1.AxisX.Step = 10
        Me.Chart1.AxisY.Step = 10
        Me.Chart1.BorderObject = ImageBorder6
        Me.Chart1.DataStyle = SysaVo.ChartFX.DataStyle.Shadows
        Me.Chart1.DesignTimeData = "C:\Programme\ChartFX for .NET 6.2\Wizard\XYZero.txt"
        Me.Chart1.Gallery = SysaVo.ChartFX.Gallery.Lines
        Me.Chart1.LineWidth = 3
        resources.ApplyResources(Me.Chart1, "Chart1")
        Me.Chart1.MarkerShape = SysaVo.ChartFX.MarkerShape.None
        Me.Chart1.Name = "Chart1"
        Me.Chart1.NSeries = 0
        Me.Chart1.NValues = 0
        Me.Chart1.Titles.AddRange(New SysaVo.ChartFX.TitleDockable() {TitleDockable1})
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'grpsprache
        '
        Me.grpsprache.BackColor = System.Drawing.Color.Transparent
        Me.grpsprache.Controls.Add(Me.PictureBox7)
        Me.grpsprache.Controls.Add(Me.PictureBox6)
        Me.grpsprache.Controls.Add(Me.PictureBox5)
        Me.grpsprache.Controls.Add(Me.PictureBox4)
        Me.grpsprache.Controls.Add(Me.PictureBox3)
        resources.ApplyResources(Me.grpsprache, "grpsprache")
        Me.grpsprache.Name = "grpsprache"
        Me.grpsprache.TabStop = False
        '
        'PictureBox7
        '
        resources.ApplyResources(Me.PictureBox7, "PictureBox7")
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.TabStop = False
        '
        'PictureBox6
        '
        resources.ApplyResources(Me.PictureBox6, "PictureBox6")
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.TabStop = False
        '
        'PictureBox5
        '
        resources.ApplyResources(Me.PictureBox5, "PictureBox5")
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.TabStop = False
        '
        'PictureBox4
        '
        resources.ApplyResources(Me.PictureBox4, "PictureBox4")
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        resources.ApplyResources(Me.PictureBox3, "PictureBox3")
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabStop = False
        '
        'PrintPreviewDialog1
        '
        resources.ApplyResources(Me.PrintPreviewDialog1, "PrintPreviewDialog1")
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        '
        'frmPellaRix
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.SeaShell
        Me.Controls.Add(Me.grpsprache)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnfwd2)
        Me.Controls.Add(Me.btnrwd2)
        Me.Controls.Add(Me.btnFfwd)
        Me.Controls.Add(Me.btnFrwd)
        Me.Controls.Add(Me.Register)
        Me.Controls.Add(Me.txtabgelesen)
        Me.Controls.Add(Me.btnRwd)
        Me.Controls.Add(Me.btnFwd)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Menu = Me.MainMenu1
        Me.Name = "frmPellaRix"
        Me.TransparencyKey = System.Drawing.Color.WhiteSmoke
        CType(Me.status_Programmfortschritt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.status_PVQualität, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.status_PVAufstellung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.status_PVPvorgabe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.status_PVUvorgabe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.status_Zeit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpQualitaet.ResumeLayout(False)
        Me.GrpQualitaet.PerformLayout()
        Me.grpAufstellung.ResumeLayout(False)
        Me.tabEingabe.ResumeLayout(False)
        Me.tabWerte.ResumeLayout(False)
        Me.tabWerte.PerformLayout()
        Me.grpinvvalue.ResumeLayout(False)
        Me.grpinvvalue.PerformLayout()
        Me.grpexportfile.ResumeLayout(False)
        Me.grpexportfile.PerformLayout()
        Me.grpanzeigeds.ResumeLayout(False)
        Me.grpanzeigeds.PerformLayout()
        CType(Me.dgSmaltable2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabChart.ResumeLayout(False)
        Me.grpanzeige.ResumeLayout(False)
        Me.grpanzeige.PerformLayout()
        Me.GrpAxe2.ResumeLayout(False)
        Me.tabResultall.ResumeLayout(False)
        CType(Me.dgResultAllTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Register.ResumeLayout(False)
        Me.Tabinfo.ResumeLayout(False)
        Me.Tabinfo.PerformLayout()
        CType(Me.dgvprojDaten2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgprojDaten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabdb.ResumeLayout(False)
        Me.tabdb.PerformLayout()
        Me.gbmodulsuche.ResumeLayout(False)
        Me.gbmodulsuche.PerformLayout()
        CType(Me.dgvauswahl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvdb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dbinverter.ResumeLayout(False)
        Me.dbinverter.PerformLayout()
        CType(Me.dgvInvModul, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInverterunknown.ResumeLayout(False)
        Me.grpInverterunknown.PerformLayout()
        Me.grpInvknown.ResumeLayout(False)
        Me.grpInvknown.PerformLayout()
        CType(Me.dgvinverterauswahl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvinverter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabcalc.ResumeLayout(False)
        Me.tabcalc.PerformLayout()
        Me.grpVerluste.ResumeLayout(False)
        Me.grpVerluste.PerformLayout()
        CType(Me.tboVerlust5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tboVerlust6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tboVerlust4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tboVerlust2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tboVerlust1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabResultpart.ResumeLayout(False)
        CType(Me.dgResultPartTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabinsertDB.ResumeLayout(False)
        Me.grpInsertModul.ResumeLayout(False)
        Me.grpInsertModul.PerformLayout()
        CType(Me.numinsertModulwidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numinsertModulleng, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numinsertModulcoecurr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numinsertModulcoevolt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numinsertModulvoc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numinsertModulisc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numinsertModulimpp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numinsertModulvmpp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numinsertModulnompower, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numinsertModuleff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpinsertInverter.ResumeLayout(False)
        Me.grpinsertInverter.PerformLayout()
        CType(Me.txtInvEff100, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvEff50, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvEff30, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvEff20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvEff10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvEff5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numInvInputV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numInvMppto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numInvMppfrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numinvnomPower, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabvergleich.ResumeLayout(False)
        Me.gpvergleich2.ResumeLayout(False)
        Me.gpvergleich2.PerformLayout()
        Me.gpvergleich1.ResumeLayout(False)
        Me.gpvergleich1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpsprache.ResumeLayout(False)
        Me.grpsprache.PerformLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
