' Lays out the main PellaRix form's controls for a 1366x768 screen. It does this by giving the one
' method below the usable width and height. The method walks the form tab by tab (data loading,
' module database, inverter, calculation, results, charts, module/inverter insert, comparison) and
' sets each control's location and size, and for some controls the colour, font and caption. Most
' coordinates are fixed pixel values. Only the tab register, some grids and charts, the bottom
' navigation row and the right-hand export column are derived from the two parameters. In a few
' places a position is read back from a control set earlier, so the order of those assignments
' matters.
Imports System.Data.OleDb
Imports System
Imports System.IO.Ports
Partial Public Class BildschirmAnpassung
    Inherits PellaRix.frmPellaRix

    ''' <summary>
    ''' Every Double expression passed to Point or Size below is converted implicitly to Integer,
    ''' rounding to nearest with ties to even. With 1366x768, for example, 1366 * 0.25 = 341.5
    ''' becomes 342.
    ''' </summary>
    Public Sub auf1366x768(ByVal intaufloesungBreit As Integer, ByVal intAufloesungHoch As Integer)

        ' Every member access in the block goes to this frmPellaRix target. Only the bare
        ' lblgelesen references further down are read from the current instance.
        With frmPellaRix
            ' The same pale yellow is used for the three data-loading buttons below, so they blend
            ' with the input tab.
            .tabEingabe.BackColor = Color.FromArgb(255, 255, 170)
            .Register.Font = New Font("Arial", 8)
            ' The register is 100 px shorter than the screen. For 1366x768 that is 1366x668,
            ' leaving room for the header strip and the bottom button row.
            .Register.Size = New Size(intaufloesungBreit, intAufloesungHoch - 100)
            ' Tab headers get one eleventh of the width minus 1. For 1366 that is 124.18 - 1 =
            ' 123.18, which becomes 123 px per tab.
            .Register.ItemSize = New Size(intaufloesungBreit / 11 - 1, 25)
            .Register.Location = New Point(0, 30)

            ' ###########################################################################################
            '   Größe der einzelnen Fenster
            ' ###########################################################################################

            'frmPellaRix: Datenabholung
            .pbdateiladen.Location = New Point(50, 420)
            ' The progress bar and the status label share the same 1190 px width starting at x 50,
            ' so they line up vertically.
            .pbdateiladen.Size = New Size(1190, 50)
            .lblStatus_Anzeige.Location = New Point(50, 20)
            .lblStatus_Anzeige.Size = New Size(1190, 50)

            .btnproopen.Location = New Point(50, 5 * 48)
            .btnMesswerte_einlesen.Location = New Point(50, 160)
            .btnMeltevo_auslesen.Location = New Point(50, 80)

            .btnanlagenueberwachung.Location = New Point(50, 320)
            .btnanlagenueberwachung.Size = New Size(200, 50)

            .btnproopen.Size = New Size(200, 50)
            .btnproopen.BackColor = Color.FromArgb(255, 255, 170)
            .btnMesswerte_einlesen.Size = New Size(200, 50)
            .btnMesswerte_einlesen.BackColor = Color.FromArgb(255, 255, 170)

            .btnMeltevo_auslesen.Size = New Size(200, 50)
            .btnMeltevo_auslesen.BackColor = Color.FromArgb(255, 255, 170)

            .dgprojDaten.Location = New Point(0, 0)
            ' The first project grid is parked at the origin and hidden. dgvprojDaten2 below is
            ' the one shown.
            .dgprojDaten.Visible = False

            .lblprjdaten.Location = New Point(0, 0)
            .dgvprojDaten2.Location = New Point(0, 30)
            ' 1366 / 1.8 = 758.9, so the project grid is 759 px wide.
            .dgvprojDaten2.Size = New Size(intaufloesungBreit / 1.8, 300)

            ' The language group sits 200 px from the right edge: x 1166 for a 1366 width.
            .grpsprache.Location = New Point(intaufloesungBreit - 200, -2)

            .PictureBox1.Location = New Point(0, -10)
            ' Unlike the register, the header picture has a fixed 1280 px width that does not
            ' follow the width parameter.
            .PictureBox1.Size = New Size(1280, 41)

            ' 768 - 70 = 698, the same y used for the bottom navigation buttons further down.
            .PictureBox2.Location = New Point(0, intAufloesungHoch - 70)
            .PictureBox2.Size = New Size(2000, 6)

            .txtabgelesen.Size = New Size(intaufloesungBreit, 16)

            ' 5 * 96 = 480.
            .btnnexteingabe.Location = New Point(1100, 5 * 96)
            .btnnexteingabe.Size = New Size(140, 40)

            .lblueberModuldatenbank.Location = New Point(0, 0)
            .gbmodulsuche.Location = New Point(0, 20)
            .gbmodulsuche.Size = New Size(300, 210)

            .GrpQualitaet.Location = New Point(0, 235)
            .GrpQualitaet.Size = New Size(300, 155)

            ' btninvClear is given the same point (160, 560) on the inverter tab.
            .btnModulClear.Location = New Point(160, 560)

            ' At 1366 the caption lands at x 342, the same x as the fixed-position grids below.
            .Label25.Location = New Point(intaufloesungBreit * 0.25, 0)
            .Label24.Location = New Point(338, 405)
            .dgvdb.Location = New Point(342, 20)
            ' Half the height: 384 px for 768. The selection grid and progress bar further down
            ' use fixed y values that do not follow this height.
            .dgvdb.Size = New Size(890, intAufloesungHoch * 0.5)
            .dgvdb.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvdb.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvdb.BackgroundColor = Color.White
            .dgvauswahl.Location = New Point(342, 425)
            .dgvauswahl.Size = New Size(890, 65)
            .dgvauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvauswahl.BackgroundColor = Color.White

            .pbmodul.Location = New Point(342, 495)
            .pbmodul.Size = New Size(890, 40)

            .btnnextmodul.Location = New Point(1100, 5 * 100)
            .btnnextmodul.Text = "zur Inverterauswahl"
            .btnnextmodul.Size = New Size(140, 40)
            .btnpremodul.Location = New Point(750, 5 * 100)
            .btnpremodul.Text = "zur Eingabe"
            .btnpremodul.Size = New Size(140, 40)

            .dgvinverter.Location = New Point(342, 20)
            ' 40 px shorter than the module grid: 384 - 40 = 344 for 768.
            .dgvinverter.Size = New Size(890, intAufloesungHoch * 0.5 - 40)
            .dgvinverter.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvinverter.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvinverter.BackgroundColor = Color.White
            .dgvinverterauswahl.Location = New Point(342, 405)
            .dgvinverterauswahl.Size = New Size(890, 75)
            .dgvinverterauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvInvModul.Location = New Point(342, 490)
            .dgvInvModul.Size = New Size(890, 75)
            .dgvInvModul.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            .dgvinverterauswahl.BackgroundColor = Color.White

            ' For 1366x768 this gives (342, 574). That puts it under dgvInvModul, which ends at
            ' 490 + 75 = 565.
            .pbinverter.Location = New Point(intaufloesungBreit * 0.25, intAufloesungHoch * 0.5 + 190)
            .pbinverter.Size = New Size(890, 40)

            .btninvClear.Location = New Point(160, 560)
            .btnnextinverter.Location = New Point(1100, 540)
            .btnnextinverter.Size = New Size(140, 40)
            .btnnextinverter.Text = "zur Berechnung"
            .btnpreinverter.Location = New Point(750, 540)
            .btnpreinverter.Size = New Size(140, 40)
            .btnpreinverter.Text = "zur Modulauswahl"
            .grpInvknown.Location = New Point(0, 30)
            .grpInvknown.Size = New Size(330, 240)
            .grpInverterunknown.Location = New Point(0, 280)
            .grpInverterunknown.Size = New Size(330, 145)

            .Label4.Location = New Point(0, 0)
            ' Same x as Label25 on the module tab: 342 for a 1366 width.
            .Label28.Location = New Point(intaufloesungBreit * 0.25, 0)
            .Label26.Location = New Point(338, 380)

            .btnBerechnung.Location = New Point(0, 420)
            ' The large calculate button sits directly under grpAufstellung (230 + 190 = 420), and
            ' the progress bar follows it at 420 + 100 = 520.
            .btnBerechnung.Size = New Size(500, 100)

            .Fortschrittsleiste.Location = New Point(0, 520)
            .Fortschrittsleiste.Size = New Size(400, 30)

            .grpVerluste.Location = New Point(0, 30)
            .grpVerluste.Size = New Size(500, 190)
            .grpAufstellung.Location = New Point(0, 230)
            .grpAufstellung.Size = New Size(500, 190)
            .Label5.Location = New Point(0, 0)
            .Label5.Size = New Size(125, 25)
            .btnprecalc.Location = New Point(750, 5 * 100)
            .btnprecalc.Size = New Size(140, 40)

            .Label6.Location = New Point(0, 0)
            ' 5 * 184 = 920.
            .grpinvvalue.Location = New Point(5 * 184, 30)
            .dgSmaltable2.Location = New Point(0, 30)
            ' Starting size for 1366x768 is 683x614.4, which becomes 683x614.
            .dgSmaltable2.Size = New Size(intaufloesungBreit * 0.5, intAufloesungHoch * 0.8)
            ' The maximum is 1024.5x576, which becomes 1024x576. Setting it after Size makes the
            ' control shrink to fit, so the grid ends up 683x576.
            .dgSmaltable2.MaximumSize = New Size(intaufloesungBreit * 0.75, intAufloesungHoch * 0.75)

            ' The export column starts 30 px right of the table's half-width: x 713 for 1366. The
            ' labels and group below use the same base.
            .grpexportfile.Location = New Point(intaufloesungBreit * 0.5 + 30, 30)
            .grpexportfile.Size = New Size(170, 150)

            ' The Y is read from the With target's grpexportfile.
            .Wertefortschritt.Location = New Point(intaufloesungBreit * 0.5 + 160, .grpexportfile.Location.Y + 250)
            .Wertefortschritt.Size = New Size(160, 10)
            ' The small progress bar is hidden, while Label7 is explicitly shown.
            .Wertefortschritt.Visible = False
            .Label7.Visible = True
            ' lblgelesen is unqualified. Its Y comes from this object, and the label, value
            ' and group below are all offset from it.
            .Label7.Location = New Point(intaufloesungBreit * 0.5 + 30, lblgelesen.Location.Y + 103)
            .Label7.Size = New Size(60, 15)
            .Label7.Text = "             "
            .Label7.BackColor = Color.IndianRed

            .lblgele.Size = New Size(60, 15)
            .lblgele.BackColor = Color.Transparent
            ' The value label sits 70 px right of its colour block (x 783 vs 713 at 1366) on the
            ' same row.
            .lblgele.Location = New Point(intaufloesungBreit * 0.5 + 100, lblgelesen.Location.Y + 103)
            .lblberechnet.Location = New Point(intaufloesungBreit * 0.5 + 30, lblgelesen.Location.Y + 50)
            .lblberechnet.Size = New Size(60, 15)
            .lblberechnet.Text = "             "

            .lblberech.Size = New Size(60, 15)
            .lblberech.Location = New Point(intaufloesungBreit * 0.5 + 100, lblgelesen.Location.Y + 53)
            .lblberechnet.BackColor = Color.LightGreen

            .grpanzeigeds.Location = New Point(intaufloesungBreit * 0.5 + 30, .lblberechnet.Location.Y + 103)
            .grpanzeigeds.Size = New Size(200, 165)

            ' Captions come from resource entries by number. Forward and back buttons that share a
            ' number (443, 444) get identical text.
            .btnFrwd.Text = res.Read_ResX(language, 534)
            .btnRwd.Text = res.Read_ResX(language, 444)
            .btnFfwd.Text = res.Read_ResX(language, 533)

            .btnFwd.Text = res.Read_ResX(language, 443)
            .btnfwd2.Text = res.Read_ResX(language, 443)
            .btnrwd2.Text = res.Read_ResX(language, 444)

            ' btnFwd and btnfwd2 get the same position and size.
            .btnFwd.Location = New Point(1050, intAufloesungHoch - 70)
            .btnFwd.Size = New Size(160, 15)
            ' The bottom row at y = height - 70 holds four slots for a 1366 width: x 0, 200, 850
            ' and 1050. The second rwd/fwd pair reuses the outer slots.
            .btnRwd.Location = New Point(0, intAufloesungHoch - 70)
            .btnRwd.Size = New Size(160, 15)
            .btnFrwd.Location = New Point(200, intAufloesungHoch - 70)
            .btnFrwd.Size = New Size(160, 15)
            .btnFfwd.Location = New Point(850, intAufloesungHoch - 70)
            .btnFfwd.Size = New Size(160, 15)
            .btnfwd2.Location = New Point(1050, intAufloesungHoch - 70)
            .btnfwd2.Size = New Size(160, 15)
            .btnrwd2.Location = New Point(0, intAufloesungHoch - 70)
            .btnrwd2.Size = New Size(160, 15)
            ' The chart leaves 50 px on each side and 270 px below: 1266x498 for 1366x768.
            .ChartImpp.Size = New Size(intaufloesungBreit - 100, intAufloesungHoch - 270)
            .ChartImpp.Location = New Point(50, 30)
            ' The axis group sits at 768 - 240 = 528, inside the chart area's lower part.
            .GrpAxe2.Location = New Point(175, intAufloesungHoch - 240)
            .GrpAxe2.Size = New Size(940, 50)
            ' 5 * 99.4 = 497, at y 588 for height 768.
            .grpanzeige.Location = New Point(5 * 99.4, intAufloesungHoch - 180)
            .dgResultPartTable.Location = New Point(0, 0)
            ' Both result tables cover the full width and height passed in.
            .dgResultPartTable.Size = New Size(intaufloesungBreit, intAufloesungHoch)
            .dgResultAllTable.Location = New Point(0, 0)
            .dgResultAllTable.Size = New Size(intaufloesungBreit, intAufloesungHoch)

            ' 5 * 106.4 = 532. The inverter insert group spans x 532 to 1168, right of the module
            ' group (x 1 to 526).
            .grpinsertInverter.Location = New Point(5 * 106.4, 6)
            .grpinsertInverter.Size = New Size(636, 555)
            .grpInsertModul.Location = New Point(1, 6)
            .grpInsertModul.Size = New Size(525, 555)

            .Label1.Font = New Font("Arial", 11, FontStyle.Bold)
            ' 87 * 4.75 = 413.25, which becomes y 413.
            .Label1.Location = New Point(7, 87 * 4.75)
            .Label1.Size = New Size(80, 20)
            .Label2.Font = New Font("Arial", 11, FontStyle.Bold)
            ' 11.5 becomes 12 under ties-to-even rounding.
            .Label2.Location = New Point(11.5, 87 * 4.75)
            .Label2.Size = New Size(80, 20)
            ' The module insert form uses a grid: inputs at x 9, labels at x 135, rows every 50 px
            ' from y 40. Labels sit 5 px lower than their input.
            .txtModulManufacturer.Size = New Size(120, 30)
            .txtModulManufacturer.Location = New Point(9, 40)
            .Label71.Location = New Point(138, 52)
            .Label71.Font = New Font("Arial", 11, FontStyle.Bold)
            ' This second Location for Label71 is the one that stays. The (138, 52) set two lines
            ' earlier is overwritten.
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


            .Label61.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label61.Size = New Size(80, 20)
            .Label61.Location = New Point(280, 45)
            .numinsertModulisc.Size = New Size(70, 30)
            ' 380 + 65 = 445. The second column has labels at x 280 and 70 px inputs at x 445, on
            ' the same 50 px rows.
            .numinsertModulisc.Location = New Point(380 + 65, 40)

            .Label64.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label64.Size = New Size(80, 20)
            .Label64.Location = New Point(280, 95)
            .numinsertModulvoc.Size = New Size(70, 30)
            .numinsertModulvoc.Location = New Point(380 + 65, 90)

            .Label63.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label63.Size = New Size(80, 20)
            .Label63.Location = New Point(280, 145)
            .numinsertModulcoevolt.Size = New Size(70, 30)
            .numinsertModulcoevolt.Location = New Point(380 + 65, 140)

            .Label69.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label69.Size = New Size(80, 20)
            .Label69.Location = New Point(280, 195)
            .numinsertModulcoecurr.Size = New Size(70, 30)
            .numinsertModulcoecurr.Location = New Point(380 + 65, 190)

            .Label66.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label66.Size = New Size(80, 20)
            .Label66.Location = New Point(280, 245)
            .numinsertModulleng.Size = New Size(70, 30)
            ' In this row the input and its label share y 245. Rows above put the input 5 px
            ' higher.
            .numinsertModulleng.Location = New Point(380 + 65, 245)

            .Label62.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label62.Size = New Size(80, 20)
            .Label62.Location = New Point(280, 295)
            .numinsertModulwidth.Size = New Size(70, 30)
            .numinsertModulwidth.Location = New Point(380 + 65, 295)

            ' The inverter insert group repeats the module grid: inputs at x 9, labels at x 135,
            ' the same row y values.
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


            .lblinveff5.Size = New Size(80, 20)
            .lblinveff5.Font = New Font("Arial", 11, FontStyle.Bold)
            ' Efficiency rows form a third column: labels at x 354, 80 px text boxes at x 512, on
            ' the same 50 px rows.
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
            ' These four insert/clear buttons only get a size and font here. Their positions are
            ' not set in this method.
            .Button4.Size = New Size(137, 72)
            .Button4.Font = New Font("Arial", 11, FontStyle.Bold)

            .btnInsertInverter.Size = New Size(173, 72)
            .btnInsertInverter.Font = New Font("Arial", 11, FontStyle.Bold)

            .Button2.Size = New Size(137, 72)
            .Button2.Font = New Font("Arial", 11, FontStyle.Bold)

            .btnInsertModul.Size = New Size(173, 72)
            .btnInsertModul.Font = New Font("Arial", 11, FontStyle.Bold)

            .btnvergleichDatei1.Location = New Point(0, 8)
            .btnvergleichDatei1.Size = New Size(130, 20)
            .chartVergleich1.Location = New Point(150, 8)
            ' The chart fills the width less 200 px: 1166x275 for 1366. 5 * 55 = 275.
            .chartVergleich1.Size = New Size(intaufloesungBreit - 200, 5 * 55)

            ' 5 * 43 = 215.
            .btnvergleich1zurück.Location = New Point(0, 5 * 43)
            .btnvergleich1zurück.Size = New Size(130, 20)
            .btnvergleich1vor.Location = New Point(0, 245)
            .btnvergleich1vor.Size = New Size(130, 20)
            .cbvergleich1.Location = New Point(0, 32)
            .cbvergleich1.Size = New Size(130, 20)
            ' 5 * 12.4 = 62, just below the combo box at y 32.
            .gpvergleich1.Location = New Point(0, 5 * 12.4)

            .btnvergleichDatei2.Location = New Point(0, 295)
            .btnvergleichDatei2.Size = New Size(130, 20)
            .cbvergleich2.Location = New Point(0, 325)
            .cbvergleich2.Size = New Size(130, 20)
            ' The second chart starts at y 295. That is just below the first one, which ends at 8
            ' + 275 = 283, and its controls repeat the first block's column at x 0.
            .chartVergleich2.Location = New Point(150, 295)
            .chartVergleich2.Size = New Size(intaufloesungBreit - 200, 5 * 55)
            .btnvergleichzurück.Location = New Point(0, 510)
            .btnvergleichzurück.Size = New Size(130, 20)
            .btnvergleich2vor.Location = New Point(0, 538)
            .btnvergleich2vor.Size = New Size(130, 20)
            .gpvergleich2.Location = New Point(0, 355)
        End With

    End Sub

End Class
