' Lays out the controls of the frmPellaRix default instance for a 1360 x 1024 screen: the input
' tab, module and inverter selection, calculation, result charts and tables, the module and
' inverter insert forms, and the two comparison charts. The caller supplies the screen width and
' height. Most coordinates are fixed, and only the expressions that use the two parameters scale.
' Some positions are read back from controls moved earlier in the same block, and from lblgelesen
' on this instance, so the order of the assignments matters. Button texts come from res.Read_ResX
' using the current language value.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Image
Imports System.Drawing.Font
Imports System.Data.OleDb
Imports System.Drawing.Printing.PrinterSettings


Partial Public Class BildschirmAnpassung
    Inherits frmPellaRix
    'Einstellung von verschiedenen MonitorAuflösungen
    Public Sub auf1360x1024(ByVal intaufloesungBreit As Integer, ByVal intaufloesungHoch As Integer)
        ' Fixed coordinates below are laid out for a 1360 x 1024 screen; only expressions that use
        ' the two parameters follow the resolution. With (frmPellaRix) targets the frmPellaRix
        ' default instance, but a name without a leading dot (lblgelesen) reads this instance's
        ' control.
        With (frmPellaRix)
            'die Eingabeoberfläch
            .tabEingabe.BackColor = Color.FromArgb(255, 255, 170)
            ' The tab control fills the full width and leaves 160 px of height for the header
            ' strip and footer; at 1360 x 1024 it becomes 1360 x 864.
            .Register.Size = New Size(intaufloesungBreit, intaufloesungHoch - 160)
            ' The width is split into 11 equal header slots. 1360 / 11 - 0.75 = 122.886 as a
            ' Double, which the implicit Integer conversion rounds to 123, so the 30 px high
            ' headers shrink as the width shrinks.
            .Register.ItemSize = New Size((intaufloesungBreit / 11) - 0.75, 30) ' Koordinate für Kopfzeile der Register 
            .Register.Location = New Point(0, 65)
            ' The load progress bar sits 330 px above the bottom edge (Y 694 at height 1024). The
            ' status label at the top shares its X of 50 and its 1100 px width.
            .pbdateiladen.Location = New Point(50, intaufloesungHoch - 330)
            .pbdateiladen.Size = New Size(1100, 50)
            .lblStatus_Anzeige.Location = New Point(50, 20)
            .lblStatus_Anzeige.Size = New Size(1100, 50)
            ' The four action buttons form a column at X 50 in 80 px steps (Meltevo 80, Messwerte
            ' 160, proopen 240, anlagenueberwachung 320). Each is 50 px high, so they stay 30 px
            ' apart.
            .btnproopen.Location = New Point(50, 240)
            .btnMesswerte_einlesen.Location = New Point(50, 160)
            .btnMeltevo_auslesen.Location = New Point(50, 80)
            .btnanlagenueberwachung.Location = New Point(50, 320)
            .btnproopen.Size = New Size(200, 50)
            .btnproopen.BackColor = Color.FromArgb(255, 255, 170)
            .btnMesswerte_einlesen.Size = New Size(200, 50)
            .btnMesswerte_einlesen.BackColor = Color.FromArgb(255, 255, 170)
            .btnMeltevo_auslesen.Size = New Size(200, 50)
            .btnMeltevo_auslesen.BackColor = Color.FromArgb(255, 255, 170)
            .btnanlagenueberwachung.Size = New Size(200, 50)
            .btnanlagenueberwachung.BackColor = Color.FromArgb(255, 255, 170)
            ' The first project grid is hidden at the origin. The second grid sits 30 px down,
            ' under lblprjdaten, and is 1360 / 1.8 = 755.56, about 756 px wide.
            .dgprojDaten.Location = New Point(0, 0)
            .dgprojDaten.Visible = False
            .lblprjdaten.Location = New Point(0, 0)
            .dgvprojDaten2.Location = New Point(0, 30)
            .dgvprojDaten2.Size = New Size(intaufloesungBreit / 1.8, 300)
            ' The top banner is 65 px high, which matches Register's Y of 65. The bottom strip
            ' starts 95 px above the screen bottom (Y 929). Its final height is 15, because the
            ' later Size assignment replaces the 30.
            .PictureBox1.Location = New Point(0, 0)
            .PictureBox1.Size = New Size(2000, 65)
            .PictureBox2.Location = New Point(0, intaufloesungHoch - 95)
            .PictureBox2.Size = New Size(2000, 30)
            .PictureBox2.Size = New Size(2000, 15)

            ' The text box spans the full screen width but stays 12 px high.
            .txtabgelesen.Size = New Size(intaufloesungBreit, 12)
            .btnnexteingabe.Location = New Point(1100, 725)
            .btnnexteingabe.Size = New Size(140, 40)

            'ModulAuswahlOberfläche
            .lblueberModuldatenbank.Location = New Point(0, 0)
            ' The search group covers Y 20 to 230 and the quality group covers Y 235 to 390, both
            ' 300 px wide. This keeps them left of the grids, which start at X 342.
            .gbmodulsuche.Location = New Point(0, 20)
            .gbmodulsuche.Size = New Size(300, 210)
            .GrpQualitaet.Location = New Point(0, 235)
            .GrpQualitaet.Size = New Size(300, 155)
            .btnModulClear.Location = New Point(0, 560)

            ' Label25 starts a quarter of the way across the width, at X 340 for width 1360.
            .Label25.Location = New Point(intaufloesungBreit * 0.25, 0)

            .Label24.Location = New Point(338, 540)
            .dgvdb.Location = New Point(342, 20)
            ' The module database grid takes half the screen height (512 px at height 1024).
            ' Columns are stretched to its 890 px width.
            .dgvdb.Size = New Size(890, intaufloesungHoch * 0.5)
            .dgvdb.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvdb.BackgroundColor = Color.White

            ' The selection grid at Y 560 to 640 and the progress bar at Y 645 to 685 stack under
            ' the database grid in the same 342 px column.
            .dgvauswahl.Location = New Size(342, 560)
            .dgvauswahl.Size = New Size(890, 80)
            .dgvauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvauswahl.BackgroundColor = Color.White

            .pbmodul.Location = New Point(342, 645)
            .pbmodul.Size = New Size(890, 40)
            ' The forward button sits at X 1100 and the back button at X 0, on the same Y 725 as
            ' btnnexteingabe. This gives each page the same navigation row.
            .btnnextmodul.Location = New Point(1100, 725)
            .btnnextmodul.Text = "zur Inverterauswahl"
            .btnnextmodul.Size = New Size(140, 40)

            .btnpremodul.Location = New Point(0, 725)
            .btnpremodul.Text = "zur Eingabe"
            .btnpremodul.Size = New Size(140, 40)


            'InverterAuswahlOberfläche
            .dgvinverter.Location = New Point(342, 20)
            ' The inverter grid is 60 px shorter than the module grid: 1024 * 0.5 - 60 = 452. Its
            ' rows grow to fit all cell contents.
            .dgvinverter.Size = New Size(890, intaufloesungHoch * 0.5 - 60)
            .dgvinverter.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvinverter.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvinverter.BackgroundColor = Color.White

            ' Below the inverter grid, the selection grid (490 to 570), the module grid (580 to
            ' 655) and the progress bar (660 to 700) stack at X 342 with 10, 5 and 5 px gaps.
            .dgvinverterauswahl.Location = New Point(342, 490)
            .dgvinverterauswahl.Size = New Size(890, 80)
            .dgvinverterauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            .dgvInvModul.Location = New Size(342, 580)
            .dgvInvModul.Size = New Size(890, 75)
            .dgvInvModul.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvinverterauswahl.BackgroundColor = Color.White
            .pbinverter.Location = New Point(342, 660)
            .pbinverter.Size = New Size(890, 40)
            .btninvClear.Location = New Point(0, 560)

            ' The navigation buttons reuse the 140 x 40 size and the X 0 / X 1100, Y 725 row of
            ' the module page.
            .btnnextinverter.Location = New Point(1100, 725)
            .btnnextinverter.Size = New Size(140, 40)
            .btnnextinverter.Text = "zur Berechnung"

            .btnpreinverter.Location = New Point(0, 725)
            .btnpreinverter.Size = New Size(140, 40)
            .btnpreinverter.Text = "zur Modulauswahl"

            ' The known-inverter group (Y 30 to 270) and the unknown-inverter group (Y 280 to 425)
            ' are 330 px wide, which ends them just before the grids at X 342.
            .grpInvknown.Location = New Point(0, 30)
            .grpInvknown.Size = New Size(330, 240)
            .grpInverterunknown.Location = New Point(0, 280)
            .grpInverterunknown.Size = New Size(330, 145)

            'Berechnungs-Oberfläche
            .Label4.Location = New Point(0, 0)

            ' Label28 gets the same quarter-width X as Label25 (340 at width 1360).
            .Label28.Location = New Point(intaufloesungBreit * 0.25, 0)

            .Label26.Location = New Point(338, 470)
            ' The calculation column stacks grpVerluste (30 to 220), grpAufstellung (230 to 420),
            ' the 100 px high start button (420 to 520) and the progress bar (520 to 550).
            .btnBerechnung.Location = New Point(0, 420)
            .btnBerechnung.Size = New Size(500, 100)
            .Fortschrittsleiste.Location = New Point(0, 520)
            .Fortschrittsleiste.Size = New Size(400, 30)
            .grpVerluste.Location = New Point(0, 30)
            .grpVerluste.Size = New Size(500, 190)
            .grpAufstellung.Location = New Point(0, 230)
            .grpAufstellung.Size = New Size(500, 190)
            .Label5.Location = New Point(0, 0)
            .Label5.Size = New Size(125, 25)
            .btnprecalc.Location = New Point(750, 500)
            .btnprecalc.Size = New Size(140, 40)

            .Label6.Location = New Point(0, 0)
            .grpinvvalue.Location = New Point(920, 30)


            .dgSmaltable2.Location = New Point(0, 30)
            ' The size asks for 680 x 819 at 1360 x 1024. The maximum set next is 1020 x 768, and
            ' WinForms clamps a control to its MaximumSize, so the grid ends up 680 x 768.
            .dgSmaltable2.Size = New Size(intaufloesungBreit * 0.5, intaufloesungHoch * 0.8)
            .dgSmaltable2.MaximumSize = New Size(intaufloesungBreit * 0.75, intaufloesungHoch * 0.75)

            ' The export group starts 30 px right of the grid's half-width edge (X 710). The value
            ' progress bar is placed at X 840 and hidden.
            .grpexportfile.Location = New Point(intaufloesungBreit * 0.5 + 30, 30)
            .grpexportfile.Size = New Size(170, 150)
            ' The Y is taken from the With target's grpexportfile.
            .Wertefortschritt.Location = New Point(intaufloesungBreit * 0.5 + 160, .grpexportfile.Location.Y + 250)
            .Wertefortschritt.Size = New Size(160, 10)
            .Wertefortschritt.Visible = False
            ' Label7 and lblberechnet have blank texts, so only their back colors (IndianRed and
            ' LightGreen) show. lblgele and lblberech sit 70 px to their right, at X 780.
            .Label7.Visible = True
            ' Label7 is 103 px below lblgelesen and lblberechnet is 50 px below it. This orders
            ' them by lblgelesen's current Y on this instance, not by a fixed value.
            .Label7.Location = New Point(intaufloesungBreit * 0.5 + 30, lblgelesen.Location.Y + 103)
            .Label7.Size = New Size(60, 15)
            .Label7.Text = "             "
            .Label7.BackColor = Color.IndianRed
            .lblgele.Size = New Size(60, 15)
            .lblgele.BackColor = Color.Transparent
            .lblgele.Location = New Point(intaufloesungBreit * 0.5 + 100, lblgelesen.Location.Y + 103)

            .lblberechnet.Location = New Point(intaufloesungBreit * 0.5 + 30, lblgelesen.Location.Y + 50)
            .lblberechnet.Size = New Size(60, 15)
            .lblberechnet.Text = "             "
            .lblberech.Size = New Size(60, 15)
            ' lblberech is 3 px lower than lblberechnet (offset 53 instead of 50), while lblgele
            ' lines up exactly with Label7.
            .lblberech.Location = New Point(intaufloesungBreit * 0.5 + 100, lblgelesen.Location.Y + 53)
            .lblberechnet.BackColor = Color.LightGreen
            ' The Y is read from the lblberechnet just moved in the With block.
            .grpanzeigeds.Location = New Point(intaufloesungBreit * 0.5 + 30, .lblberechnet.Location.Y + 103)
            ' The display group therefore lands 153 px below lblgelesen and stretches 165 px
            ' further.
            .grpanzeigeds.Size = New Size(200, 165)

            ' Each text is fetched by a numeric resource key for the current language. btnFwd and
            ' btnfwd2 share key 443, and btnRwd and btnrwd2 share key 444.
            .btnFrwd.Text = res.Read_ResX(language, 534)
            .btnRwd.Text = res.Read_ResX(language, 444)
            .btnFfwd.Text = res.Read_ResX(language, 533)
            .btnFwd.Text = res.Read_ResX(language, 443)
            .btnfwd2.Text = res.Read_ResX(language, 443)
            .btnrwd2.Text = res.Read_ResX(language, 444)


            ' All six navigation buttons sit on one row 70 px above the bottom (Y 954), at X 0,
            ' 200, 850 and 1050. The two forward buttons share a spot, and so do the two backward
            ' ones.
            .btnFwd.Location = New Point(1050, intaufloesungHoch - 70)
            .btnFwd.Size = New Size(160, 15)
            .btnRwd.Location = New Point(0, intaufloesungHoch - 70)
            .btnRwd.Size = New Size(160, 15)
            .btnFrwd.Location = New Point(200, intaufloesungHoch - 70)
            .btnFrwd.Size = New Size(160, 15)
            .btnFfwd.Location = New Point(850, intaufloesungHoch - 70)
            .btnFfwd.Size = New Size(160, 15)
            .btnfwd2.Location = New Point(1050, intaufloesungHoch - 70)
            .btnfwd2.Size = New Size(160, 15)
            .btnrwd2.Location = New Point(0, intaufloesungHoch - 70)
            .btnrwd2.Size = New Size(160, 15)

            ' The chart keeps 50 px margins on each side and uses the height minus 270, which is
            ' 1260 x 754 at 1360 x 1024. Below it, GrpAxe2 (Y 784) and grpanzeige (Y 844) follow
            ' the screen height.
            .ChartImpp.Size = New Size(intaufloesungBreit - 100, intaufloesungHoch - 270)
            .ChartImpp.Location = New Point(50, 30)
            .GrpAxe2.Location = New Point(175, intaufloesungHoch - 240)
            .GrpAxe2.Size = New Size(940, 50)
            .grpanzeige.Location = New Point(450, intaufloesungHoch - 180)
            .dgResultPartTable.Location = New Point(0, 0)
            ' Both result tables fill the whole screen at the origin.
            .dgResultPartTable.Size = New Size(intaufloesungBreit, intaufloesungHoch)
            .dgResultAllTable.Location = New Point(0, 0)
            .dgResultAllTable.Size = New Size(intaufloesungBreit, intaufloesungHoch)

            'Suchfeldkontrolle -> Modul hinzufügen
            .grpinsertInverter.Location = New Point(532, 6)
            .grpinsertInverter.Size = New Size(636, 555)
            .grpInsertModul.Location = New Point(1, 6)
            .grpInsertModul.Size = New Size(525, 555)
            ' Each label gets its own new 11 pt bold Arial Font instance.
            .Label1.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label1.Location = New Point(7, 413)
            .Label1.Size = New Size(80, 20)
            .Label2.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label2.Location = New Point(12, 413)
            .Label2.Size = New Size(80, 20)
            ' Left column: inputs at X 9 and 120 px wide, with their labels at X about 135 and 5
            ' px lower. Rows are spaced 50 px apart from Y 40 to 340.
            .txtModulManufacturer.Size = New Size(120, 30)
            .txtModulManufacturer.Location = New Point(9, 40)
            .Label71.Location = New Point(138, 52)
            .Label71.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label71.Location = New Point(135, 45)
            .Label59.Size = New Size(80, 20)
            .Label59.Location = New Point(135, 95)
            .Label59.Font = New Font("Arial", 11, FontStyle.Bold)
            .txtModulName.Size = New Size(120, 30)
            .txtModulName.Location = New Point(9, 90)
            .Label65.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label65.Location = New Point(135, 145)
            .Label65.Size = New Size(80, 20)
            .cbModulCellType.Size = New Size(120, 32)
            .cbModulCellType.Location = New Point(9, 140)
            .lblModuleff.Size = New Size(80, 20)
            .lblModuleff.Location = New Point(135, 195)
            .lblModuleff.Font = New Font("Arial", 11, FontStyle.Bold)
            .numinsertModuleff.Size = New Size(120, 30)
            .numinsertModuleff.Location = New Point(9, 190)
            .Label68.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label68.Size = New Size(80, 20)
            .Label68.Location = New Point(135, 245)
            .numinsertModulnompower.Size = New Size(120, 30)
            .numinsertModulnompower.Location = New Point(9, 240)
            .Label70.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label70.Size = New Size(80, 20)
            .Label70.Location = New Point(135, 295)
            .numinsertModulvmpp.Size = New Size(120, 30)
            .numinsertModulvmpp.Location = New Point(9, 290)
            .Label67.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label67.Size = New Size(80, 20)
            .Label67.Location = New Point(135, 345)
            .numinsertModulimpp.Size = New Size(120, 30)
            .numinsertModulimpp.Location = New Point(9, 340)

            ' Right column: labels at X 280 and 70 px inputs at X 445, in the same 50 px rows. The
            ' length field at Y 245 is 5 px lower than the rhythm of the other inputs.
            .Label61.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label61.Size = New Size(80, 20)
            .Label61.Location = New Point(280, 45)
            .numinsertModulisc.Size = New Size(70, 30)
            .numinsertModulisc.Location = New Point(445, 40)
            .Label64.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label64.Size = New Size(80, 20)
            .Label64.Location = New Point(280, 95)
            .numinsertModulvoc.Size = New Size(70, 30)
            .numinsertModulvoc.Location = New Point(445, 90)
            .Label63.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label63.Size = New Size(80, 20)
            .Label63.Location = New Point(280, 145)
            .numinsertModulcoevolt.Size = New Size(70, 30)
            .numinsertModulcoevolt.Location = New Point(445, 140)
            .Label69.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label69.Size = New Size(80, 20)
            .Label69.Location = New Point(280, 195)
            .numinsertModulcoecurr.Size = New Size(70, 30)
            .numinsertModulcoecurr.Location = New Point(445, 190)
            .Label66.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label66.Size = New Size(80, 20)
            .Label66.Location = New Point(280, 245)
            .numinsertModulleng.Size = New Size(70, 30)
            .numinsertModulleng.Location = New Point(445, 245)
            .Label62.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label62.Size = New Size(80, 20)
            .Label62.Location = New Point(280, 295)
            .numinsertModulwidth.Size = New Size(70, 30)
            .numinsertModulwidth.Location = New Point(445, 295)

            'Suchfeldkontrolle -> Inverter hinzufügen
            .lblinvhersteller.Size = New Size(80, 20)
            .lblinvhersteller.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinvhersteller.Location = New Point(135, 45)
            .txtinvhersteller.Size = New Size(120, 30)
            .txtinvhersteller.Location = New Point(9, 40)
            .lblinvname.Size = New Size(80, 20)
            .lblinvname.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinvname.Location = New Point(135, 95)
            .txtinvname.Size = New Size(120, 30)
            .txtinvname.Location = New Point(9, 90)
            .lblinvNomPower.Size = New Size(80, 20)
            .lblinvNomPower.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinvNomPower.Location = New Point(135, 145)
            .numinvnomPower.Size = New Size(120, 30)
            .numinvnomPower.Location = New Point(9, 140)
            .lblinvmppTo.Size = New Size(80, 20)
            .lblinvmppTo.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinvmppTo.Location = New Point(135, 195)
            .numInvMppto.Size = New Size(120, 30)
            .numInvMppto.Location = New Point(9, 190)
            .lblivMppFrom.Size = New Size(80, 20)
            .lblivMppFrom.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblivMppFrom.Location = New Point(135, 245)
            .numInvMppfrom.Size = New Size(120, 30)
            .numInvMppfrom.Location = New Point(9, 240)
            .lblinvInputVoltage.Size = New Size(80, 20)
            .lblinvInputVoltage.Location = New Point(135, 295)
            .lblinvInputVoltage.Font = New Font("Arial", 11, FontStyle.Bold)
            .numInvInputV.Size = New Size(120, 30)
            .numInvInputV.Location = New Point(9, 290)

            ' The six efficiency fields form a second column, with labels at X 354 and 80 px text
            ' boxes at X 512, in the same rows.
            .lblinveff5.Size = New Size(80, 20)
            .lblinveff5.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinveff5.Location = New Point(354, 45)
            .txtInvEff5.Size = New Size(80, 30)
            .txtInvEff5.Location = New Point(512, 40)
            .lblinveff10.Size = New Size(80, 20)
            .lblinveff10.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinveff10.Location = New Point(354, 95)
            .txtInvEff10.Size = New Size(80, 30)
            .txtInvEff10.Location = New Point(512, 90)
            .lblinveff20.Size = New Size(80, 20)
            .lblinveff20.Location = New Point(354, 145)
            .lblinveff20.Font = New Font("Arial", 11, FontStyle.Bold)
            .txtInvEff20.Size = New Size(80, 30)
            .txtInvEff20.Location = New Point(512, 140)
            .lblinveff30.Size = New Size(80, 20)
            .lblinveff30.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinveff30.Location = New Point(354, 195)
            .txtInvEff30.Size = New Size(80, 30)
            .txtInvEff30.Location = New Point(512, 190)
            .lblinveff50.Size = New Size(80, 20)
            .lblinveff50.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinveff50.Location = New Point(354, 245)
            .txtInvEff50.Size = New Size(80, 30)
            .txtInvEff50.Location = New Point(512, 240)
            .lblinveff100.Size = New Size(80, 20)
            .lblinveff100.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinveff100.Location = New Point(354, 295)
            .txtInvEff100.Size = New Size(80, 30)
            .txtInvEff100.Location = New Point(512, 290)

            ' Only size and font are set here, so these four buttons keep whatever location they
            ' already have.
            .Button4.Size = New Size(137, 72)
            .Button4.Font = New Font("Arial", 11, FontStyle.Bold)
            .btnInsertInverter.Size = New Size(173, 72)
            .btnInsertInverter.Font = New Font("Arial", 11, FontStyle.Bold)
            .Button2.Size = New Size(137, 72)
            .Button2.Font = New Font("Arial", 11, FontStyle.Bold)

            .btnInsertModul.Size = New Size(173, 72)
            .btnInsertModul.Font = New Font("Arial", 11, FontStyle.Bold)
            ' The comparison view has two identical blocks, one at Y 8 and one at Y 330. Each has
            ' 120 px wide controls at X 0 and a chart from X 150 that is 200 px narrower than the
            ' screen (1160 at width 1360) and 275 px high.
            .btnvergleichDatei1.Location = New Point(0, 8)
            .btnvergleichDatei1.Size = New Size(120, 20)
            .chartVergleich1.Location = New Point(150, 8)
            .chartVergleich1.Size = New Size(intaufloesungBreit - 200, 275)
            .btnvergleich1zurück.Location = New Point(0, 221)
            .btnvergleich1zurück.Size = New Size(120, 20)
            .btnvergleich1vor.Location = New Point(0, 261)
            .btnvergleich1vor.Size = New Size(120, 20)
            .cbvergleich1.Location = New Point(0, 37)
            .cbvergleich1.Size = New Size(120, 20)
            .gpvergleich1.Location = New Point(0, 67)
            .btnvergleichDatei2.Location = New Point(0, 330)
            .btnvergleichDatei2.Size = New Size(120, 20)
            .cbvergleich2.Location = New Point(0, 361)
            .cbvergleich2.Size = New Size(120, 20)
            .chartVergleich2.Location = New Point(150, 330)
            .chartVergleich2.Size = New Size(intaufloesungBreit - 200, 275)
            ' The lower block's back and forward buttons sit 28 px apart. The upper block's
            ' buttons are 40 px apart.
            .btnvergleichzurück.Location = New Point(0, 546)
            .btnvergleichzurück.Size = New Size(120, 20)
            .btnvergleich2vor.Location = New Point(0, 574)
            .btnvergleich2vor.Size = New Size(120, 20)
            .gpvergleich2.Location = New Point(0, 391)
        End With
    End Sub
End Class
