' Arranges the frmPellaRix form for a given screen width and height by setting position, size and,
' for some controls, colour, font and text, section by section for each tab page and for the
' module and inverter insert groups. A single method does all the work inside one With block on
' the default instance. Most values are fixed pixel numbers and only some are derived from the two
' parameters. A few placements read the position of a control set earlier in the block, so moving
' or reordering those assignments shifts the controls that depend on them. Texts on the chart tab
' are read through res.Read_ResX using the language value, while other button texts are fixed
' strings.
Imports SysaVo
Partial Public Class BildschirmAnpassung
    Inherits frmPellaRix

    ''' <summary>
    ''' Lays out the default frmPellaRix for width intaufloesungBreit and height intAufloesungHoch.
    ''' The height is taken ByRef but only read, so the caller's variable stays as passed. VB
    ''' converts the Double results of "/" and "*" to Integer when they reach Point and Size,
    ''' rounding to the nearest whole number with ties going to the even value. The sizes that
    ''' ignore the parameters (for example 900, 1280, 650) stay the same at every resolution.
    ''' </summary>
    Public Sub auf1024x768(ByVal intaufloesungBreit As Integer, ByRef intAufloesungHoch As Integer)


        ' A bare form class name in VB refers to that form's default instance, so every dotted
        ' member below changes the default frmPellaRix, not Me.
        With frmPellaRix

            ' Same pale yellow as the three start buttons further down.
            .tabEingabe.BackColor = Color.FromArgb(255, 255, 170)
            .Register.Font = New Font("Arial", 8)

            ' The tab control takes the full width and the height minus 100, so 1024x768 gives
            ' 1024 by 668.
            .Register.Size = New Size(intaufloesungBreit, intAufloesungHoch - 100)
            ' Tab header width is width/11 - 1: 1024/11 = 93.09, minus 1 = 92.09, stored as 92, so
            ' eleven headers fit in 1012 pixels.
            .Register.ItemSize = New Size(intaufloesungBreit / 11 - 1, 25)
            ' PictureBox1 is placed at y -10 with height 41, so its lower edge is at y 31. The tab
            ' control starts at y 30, at that edge.
            .Register.Location = New Point(0, 30)

            ' Fixed 900-pixel bar at x 50, not scaled with the width.
            .pbdateiladen.Location = New Point(50, 420)

            .pbdateiladen.Size = New Size(900, 50)
            .lblStatus_Anzeige.Location = New Point(50, 20)

            .lblStatus_Anzeige.Size = New Size(900, 50)

            '########################################################################################
            '######################### Start-Bildschirm Tab 1  ######################################
            '########################################################################################

            .btnproopen.Location = New Point(50, 240)
            ' The four start buttons sit in one column at x 50, 80 pixels apart (y 80, 160, 240,
            ' 320). Each is 50 tall, which leaves a 30-pixel gap between them.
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

            ' The first project grid is parked at the origin and hidden. dgvprojDaten2 below the
            ' label at y 30 is the visible one.
            .dgprojDaten.Location = New Point(0, 0)
            .dgprojDaten.Visible = False
            .lblprjdaten.Location = New Point(0, 0)
            .dgvprojDaten2.Location = New Point(0, 30)
            ' 1024/1.8 = 568.9, so the grid is 569 wide and 300 tall.
            .dgvprojDaten2.Size = New Size(intaufloesungBreit / 1.8, 300)

            ' Anchored 200 pixels from the right edge, at x 824 for 1024, and 2 pixels above the
            ' top.
            .grpsprache.Location = New Point(intaufloesungBreit - 200, -2)

            .PictureBox1.Location = New Point(0, -10)
            .PictureBox1.Size = New Size(1280, 41)
            ' The bottom strip sits 70 pixels above the height, at y 698 for 768. This is the same
            ' row the tab 6 navigation buttons use.
            .PictureBox2.Location = New Point(0, intAufloesungHoch - 70)
            .PictureBox2.Size = New Size(2000, 15)
            ' Full width and 15 tall, independent of the strip sizes around it.
            .txtabgelesen.Size = New Size(intaufloesungBreit, 15)
            ' This second size assignment is the one that stays, so PictureBox2 ends up 2000 by
            ' 12.
            .PictureBox2.Size = New Size(2000, 12)


            '########################################################################################
            '######################### Modul-Eingabe Tab 2    #######################################
            '########################################################################################
            .btnnexteingabe.Location = New Point(810, 480)
            .btnnexteingabe.Size = New Size(140, 40)


            ' Tab 2 has a left column at x 0 for the search and quality groups (y 20 to 230 and
            ' 235 to 390). The grids and their captions sit in a right column at x 342 and 338.
            .lblueberModuldatenbank.Location = New Point(0, 0)
            .gbmodulsuche.Location = New Point(0, 20)
            .gbmodulsuche.Size = New Size(300, 210)
            .GrpQualitaet.Location = New Point(0, 235)
            .GrpQualitaet.Size = New Size(300, 155)
            .btnModulClear.Location = New Point(160, 560)
            .Label25.Location = New Point(338, 0)
            .Label24.Location = New Point(338, 410)
            .dgvdb.Location = New Point(342, 20)
            ' Half the height: 384 for 768. The grid spans y 20 to 404, just above Label24 at 410
            ' and the selection grid at 425.
            .dgvdb.Size = New Size(650, intAufloesungHoch * 0.5)
            .dgvdb.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvdb.BackgroundColor = Color.White
            .dgvauswahl.Location = New Size(342, 425)
            .dgvauswahl.Size = New Size(650, 75)
            ' Columns stretch to fill the 650-pixel width. The larger grid above sizes only its
            ' rows.
            .dgvauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvauswahl.BackgroundColor = Color.White
            .pbmodul.Location = New Point(342, 510)
            .pbmodul.Size = New Size(650, 40)
            .btnnextmodul.Location = New Point(800, 500)
            ' Fixed strings, so these captions do not follow the language used for the tab 6
            ' buttons.
            .btnnextmodul.Text = "zur Inverterauswahl"
            .btnnextmodul.Size = New Size(140, 40)
            .btnpremodul.Location = New Point(550, 500)
            .btnpremodul.Text = "zur Eingabe"
            .btnpremodul.Size = New Size(140, 40)
            '########################################################################################
            '######################### Inverter-Eingabe Tab 3 #######################################
            '########################################################################################
            .dgvinverter.Location = New Point(342, 20)
            ' Half the height minus 40: 384 - 40 = 344 for 768, so the grid ends at y 364. That is
            ' just above Label26 at 365 and the selection grid at 385.
            .dgvinverter.Size = New Size(650, intAufloesungHoch * 0.5 - 40)
            .dgvinverter.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvinverter.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvinverter.BackgroundColor = Color.White
            ' Selection grid at 385 to 445 and module grid at 455 to 515, then the progress bar at
            ' 520 to 560.
            .dgvinverterauswahl.Location = New Point(342, 385)
            .dgvinverterauswahl.Size = New Size(650, 60)
            .dgvinverter.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvinverterauswahl.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvinverterauswahl.BackgroundColor = Color.White
            .dgvInvModul.Location = New Size(342, 455)
            .dgvInvModul.Size = New Size(650, 60)
            .dgvInvModul.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

            .pbinverter.Location = New Point(342, 520)
            .pbinverter.Size = New Size(650, 40)

            ' Same spot as btnModulClear on tab 2.
            .btninvClear.Location = New Point(160, 560)
            .btnnextinverter.Location = New Point(800, 500)

            .btnnextinverter.Size = New Size(140, 40)

            .btnnextinverter.Text = "zur Berechnung"
            .btnpreinverter.Location = New Point(550, 500)
            .btnpreinverter.Size = New Size(140, 40)
            .btnpreinverter.Text = "zur Modulauswahl"

            ' Known-inverter group at y 30 to 270 and unknown-inverter group at 280 to 425, both
            ' 330 wide.
            .grpInvknown.Location = New Point(0, 30)
            .grpInvknown.Size = New Size(330, 240)
            .grpInverterunknown.Location = New Point(0, 280)
            .grpInverterunknown.Size = New Size(330, 145)
            .Label4.Location = New Point(0, 0)

            ' A quarter of the width: x 256 for 1024.
            .Label28.Location = New Point(intaufloesungBreit * 0.25, 0)

            .Label26.Location = New Point(338, 365)

            '########################################################################################
            '######################### Kalkulation Tab 4 ############################################
            '########################################################################################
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
            ' Second column of tab 4, beside the 500-wide groups.
            .grpinvvalue.Location = New Point(720, 30)

            '########################################################################################
            '######################### Anzeige der Daten Tab 5 ######################################
            '########################################################################################
            .dgSmaltable2.Location = New Point(0, 30)
            ' Asks for half the width and 0.8 of the height: 512 by 614.4, stored as 614, for
            ' 1024x768.
            .dgSmaltable2.Size = New Size(intaufloesungBreit * 0.5, intAufloesungHoch * 0.8)
            ' Maximum is 0.75 of each: 768 by 576. WinForms shrinks a control to a newly set
            ' MaximumSize, so at 1024x768 the grid ends up 512 by 576.
            .dgSmaltable2.MaximumSize = New Size(intaufloesungBreit * 0.75, intAufloesungHoch * 0.75)
            ' Half the width plus 30: x 542 for 1024, 30 pixels right of where the grid's asked
            ' width ends.
            .grpexportfile.Location = New Point((intaufloesungBreit * 0.5) + 30, 30)
            .grpexportfile.Size = New Size(170, 150)
            ' grpexportfile is read from the default instance being arranged, so the bar follows
            ' the group placed above.
            .Wertefortschritt.Location = New Point(intaufloesungBreit * 0.5 + 160, .grpexportfile.Location.Y + 250)
            ' With width 1024 the bar lands at x 672 and y 280 (30 + 250). It starts hidden.
            .Wertefortschritt.Size = New Size(160, 10)
            .Wertefortschritt.Visible = False
            .Label7.Visible = True
            ' lblgelesen is read without a dot, from this object. Label7 sits 103 pixels
            ' below it, lblberechnet 50 below and lblberech 53 below.
            .Label7.Location = New Point(intaufloesungBreit * 0.5 + 30, lblgelesen.Location.Y + 103)
            .Label7.Size = New Size(60, 15)
            ' Label7 and lblberechnet get text made of blanks plus a back colour, so at 60 by 15
            ' they show as coloured patches. lblgele and lblberech sit 70 pixels to the right of
            ' each, with lblberech 3 pixels lower than lblberechnet.
            .Label7.Text = "             "
            .Label7.BackColor = Color.IndianRed
            .lblgele.Size = New Size(60, 15)
            .lblgele.BackColor = Color.Transparent
            .lblgele.Location = New Point(intaufloesungBreit * 0.5 + 100, lblgelesen.Location.Y + 103)
            .lblberechnet.Location = New Point(intaufloesungBreit * 0.5 + 30, lblgelesen.Location.Y + 50)
            .lblberechnet.Size = New Size(60, 15)
            .lblberechnet.Text = "             "
            .lblberech.Size = New Size(60, 15)
            .lblberech.Location = New Point(intaufloesungBreit * 0.5 + 100, lblgelesen.Location.Y + 53)
            .lblberechnet.BackColor = Color.LightGreen
            ' Placed relative to the default instance's lblberechnet, 103 pixels below it.
            .grpanzeigeds.Location = New Point(intaufloesungBreit * 0.5 + 30, .lblberechnet.Location.Y + 103)
            ' Its y is lblgelesen's y + 50 + 103, so changing the lblberechnet offset above also
            ' moves this group.
            .grpanzeigeds.Size = New Size(200, 165)

            '########################################################################################
            '######################### Grafische Ausgabe Tab 6 #######################################
            '########################################################################################

            .btnFrwd.Text = res.Read_ResX(language, 534)
            ' Caption texts come from res.Read_ResX with the language value and a numeric key.
            ' btnFwd and btnfwd2 use the same key, as do btnRwd and btnrwd2.
            .btnRwd.Text = res.Read_ResX(language, 444)
            .btnFfwd.Text = res.Read_ResX(language, 533)
            .btnFwd.Text = res.Read_ResX(language, 443)
            .btnfwd2.Text = res.Read_ResX(language, 443)
            .btnrwd2.Text = res.Read_ResX(language, 444)
            ' All six navigation buttons sit on one row 70 above the height (y 698 for 768), at x
            ' 0, 200, 550 and 750. btnfwd2 takes btnFwd's exact rectangle and btnrwd2 takes
            ' btnRwd's.
            .btnFwd.Location = New Point(750, intAufloesungHoch - 70)
            .btnFwd.Size = New Size(160, 15)
            .btnRwd.Location = New Point(0, intAufloesungHoch - 70)
            .btnRwd.Size = New Size(160, 15)
            .btnFrwd.Location = New Point(200, intAufloesungHoch - 70)
            .btnFrwd.Size = New Size(160, 15)
            .btnFfwd.Location = New Point(550, intAufloesungHoch - 70)
            .btnFfwd.Size = New Size(160, 15)
            .btnfwd2.Location = New Point(750, intAufloesungHoch - 70)
            .btnfwd2.Size = New Size(160, 15)
            .btnrwd2.Location = New Point(0, intAufloesungHoch - 70)
            .btnrwd2.Size = New Size(160, 15)

            ' The chart is width - 100 by height - 280 (924 by 488 for 1024x768) at (50, 30),
            ' ending at y 518. The axis group follows at height - 230 (538) and the display group
            ' at height - 180 (588).
            .ChartImpp.Size = New Size(intaufloesungBreit - 100, intAufloesungHoch - 280)
            .ChartImpp.Location = New Point(50, 30)
            .GrpAxe2.Location = New Point(40, intAufloesungHoch - 230)
            .GrpAxe2.Size = New Size(950, 50)

            .grpanzeige.Location = New Point(360, intAufloesungHoch - 180)
            '########################################################################################
            '######################### Genaue Anzeige Tab 7 #########################################
            '########################################################################################

            .dgResultPartTable.Location = New Point(0, 0)
            ' Both result tables are placed at the origin at full width and height, so they occupy
            ' the same area of the tab.
            .dgResultPartTable.Size = New Size(intaufloesungBreit, intAufloesungHoch)
            .dgResultAllTable.Location = New Point(0, 0)
            .dgResultAllTable.Size = New Size(intaufloesungBreit, intAufloesungHoch)

            '########################################################################################
            '######################### Modul/Wechselrichter-Anlage einfügen Popup ###################
            '########################################################################################
            .grpinsertInverter.Location = New Point(532, 6)
            ' The module group (x 1 to 526) and the inverter group (x 532 to 1012) sit side by
            ' side, both 555 tall.
            .grpinsertInverter.Size = New Size(480, 555)
            .grpInsertModul.Location = New Point(1, 6)
            .grpInsertModul.Size = New Size(525, 555)

            '###############MODULE


            .Label1.Font = New Font("Arial", 9, FontStyle.Regular)
            ' Label1 and Label2 are given nearly the same spot, 5 pixels apart horizontally.
            .Label1.Location = New Point(7, 413)
            .Label1.Size = New Size(80, 20)
            .Label2.Font = New Font("Arial", 9, FontStyle.Regular)
            .Label2.Location = New Point(12, 413)
            .Label2.Size = New Size(80, 20)

            ' The module form uses two columns of rows 50 pixels apart. On the left, inputs are at
            ' x 9 and labels at x 135 for y 40 to 340. On the right, labels are at x 280 and
            ' inputs at x 445 for y 40 to 290. Each label is 5 pixels below its input's row value.
            .txtModulManufacturer.Size = New Size(120, 30)
            .txtModulManufacturer.Location = New Point(9, 40)

            .Label71.Location = New Point(135 + 3, 42 + 10)
            .Label71.Font = New Font("Arial", 9, FontStyle.Regular)
            ' This second location assignment is the one that stays, so Label71 ends at (135, 45).
            .Label71.Location = New Point(135, 45)
            .Label59.Size = New Size(80, 20)
            .Label59.Location = New Point(135, 90 + 5)
            .Label59.Font = New Font("Arial", 9, FontStyle.Regular)
            .txtModulName.Size = New Size(120, 30)
            .txtModulName.Location = New Point(9, 90)

            .Label65.Font = New Font("Arial", 9, FontStyle.Regular)
            .Label65.Location = New Point(135, 140 + 5)
            .Label65.Size = New Size(80, 20)
            .cbModulCellType.Size = New Size(120, 32)
            .cbModulCellType.Location = New Point(9, 140)

            .lblModuleff.Size = New Size(80, 20)
            .lblModuleff.Location = New Point(135, 190 + 5)
            .lblModuleff.Font = New Font("Arial", 9, FontStyle.Regular)
            .numinsertModuleff.Size = New Size(120, 30)
            .numinsertModuleff.Location = New Point(9, 190)

            .Label68.Font = New Font("Arial", 9, FontStyle.Regular)
            .Label68.Size = New Size(80, 20)
            .Label68.Location = New Point(135, 240 + 5)
            .numinsertModulnompower.Size = New Size(120, 30)
            .numinsertModulnompower.Location = New Point(9, 240)

            .Label70.Font = New Font("Arial", 9, FontStyle.Regular)
            .Label70.Size = New Size(80, 20)
            .Label70.Location = New Point(135, 290 + 5)
            .numinsertModulvmpp.Size = New Size(120, 30)
            .numinsertModulvmpp.Location = New Point(9, 290)
            .Label67.Font = New Font("Arial", 9, FontStyle.Regular)
            .Label67.Size = New Size(80, 20)
            .Label67.Location = New Point(135, 340 + 5)
            .numinsertModulimpp.Size = New Size(120, 30)
            .numinsertModulimpp.Location = New Point(9, 340)

            .Label61.Font = New Font("Arial", 9, FontStyle.Regular)
            .Label61.Size = New Size(80, 20)
            .Label61.Location = New Point(280, 40 + 5)
            .numinsertModulisc.Size = New Size(70, 30)
            .numinsertModulisc.Location = New Point(445, 40)

            .Label64.Font = New Font("Arial", 9, FontStyle.Regular)
            .Label64.Size = New Size(80, 20)
            .Label64.Location = New Point(280, 90 + 5)
            .numinsertModulvoc.Size = New Size(70, 30)
            .numinsertModulvoc.Location = New Point(445, 90)

            .Label63.Font = New Font("Arial", 9, FontStyle.Regular)
            .Label63.Size = New Size(80, 20)
            .Label63.Location = New Point(280, 140 + 5)
            .numinsertModulcoevolt.Size = New Size(70, 30)
            .numinsertModulcoevolt.Location = New Point(445, 140)

            .Label69.Font = New Font("Arial", 9, FontStyle.Regular)
            .Label69.Size = New Size(80, 20)
            .Label69.Location = New Point(280, 190 + 5)
            .numinsertModulcoecurr.Size = New Size(70, 30)
            .numinsertModulcoecurr.Location = New Point(445, 190)

            .Label66.Font = New Font("Arial", 9, FontStyle.Regular)
            .Label66.Size = New Size(80, 20)
            .Label66.Location = New Point(280, 240 + 5)
            .numinsertModulleng.Size = New Size(70, 30)
            ' Uses y 245 here and 295 for the width input, level with their labels rather than the
            ' row values 240 and 290 used by the other inputs.
            .numinsertModulleng.Location = New Point(445, 245)

            .Label62.Font = New Font("Arial", 9, FontStyle.Regular)
            .Label62.Size = New Size(80, 20)
            .Label62.Location = New Point(280, 290 + 5)
            .numinsertModulwidth.Size = New Size(70, 30)
            .numinsertModulwidth.Location = New Point(445, 295)

            '###############WECHSELRICHTER
            .lblinvhersteller.Size = New Size(80, 20)
            .lblinvhersteller.Font = New Font("Arial", 9, FontStyle.Regular)
            .lblinvhersteller.Location = New Point(95, 45)
            .txtinvhersteller.Size = New Size(80, 30)
            .txtinvhersteller.Location = New Point(9, 40)
            .lblinvname.Size = New Size(80, 20)
            .lblinvname.Font = New Font("Arial", 9, FontStyle.Regular)
            .lblinvname.Location = New Point(95, 95)
            .txtinvname.Size = New Size(80, 30)
            .txtinvname.Location = New Point(9, 90)
            .lblinvNomPower.Size = New Size(80, 20)
            .lblinvNomPower.Font = New Font("Arial", 9, FontStyle.Regular)
            .lblinvNomPower.Location = New Point(95, 145)
            .numinvnomPower.Size = New Size(80, 30)
            .numinvnomPower.Location = New Point(9, 140)
            .lblinvmppTo.Size = New Size(80, 20)
            .lblinvmppTo.Font = New Font("Arial", 9, FontStyle.Regular)
            .lblinvmppTo.Location = New Point(95, 195)
            .numInvMppto.Size = New Size(80, 30)
            .numInvMppto.Location = New Point(9, 190)
            .lblivMppFrom.Size = New Size(80, 20)
            .lblivMppFrom.Font = New Font("Arial", 9, FontStyle.Regular)
            .lblivMppFrom.Location = New Point(95, 245)
            .numInvMppfrom.Size = New Size(80, 30)
            .numInvMppfrom.Location = New Point(9, 240)
            .lblinvInputVoltage.Size = New Size(80, 20)
            .lblinvInputVoltage.Location = New Point(95, 295)
            .lblinvInputVoltage.Font = New Font("Arial", 9, FontStyle.Regular)
            .numInvInputV.Size = New Size(80, 30)
            .numInvInputV.Location = New Point(9, 290)

            .lblinveff5.Size = New Size(80, 20)
            .lblinveff5.Font = New Font("Arial", 9, FontStyle.Regular)
            .lblinveff5.Location = New Point(245, 45)
            .txtInvEff5.Size = New Size(80, 30)
            .txtInvEff5.Location = New Point(390, 40)
            .lblinveff10.Size = New Size(80, 20)
            .lblinveff10.Font = New Font("Arial", 9, FontStyle.Regular)
            .lblinveff10.Location = New Point(245, 95)
            .txtInvEff10.Size = New Size(80, 30)
            .txtInvEff10.Location = New Point(390, 90)
            .lblinveff20.Size = New Size(80, 20)
            .lblinveff20.Location = New Point(245, 145)
            .lblinveff20.Font = New Font("Arial", 9, FontStyle.Regular)
            .txtInvEff20.Size = New Size(80, 30)
            .txtInvEff20.Location = New Point(390, 140)
            .lblinveff30.Size = New Size(80, 20)
            .lblinveff30.Font = New Font("Arial", 9, FontStyle.Regular)
            .lblinveff30.Location = New Point(245, 195)
            .txtInvEff30.Size = New Size(80, 30)
            .txtInvEff30.Location = New Point(390, 190)
            .lblinveff50.Size = New Size(80, 20)
            .lblinveff50.Font = New Font("Arial", 9, FontStyle.Regular)
            .lblinveff50.Location = New Point(245, 245)
            .txtInvEff50.Size = New Size(80, 30)
            .txtInvEff50.Location = New Point(390, 240)
            .lblinveff100.Size = New Size(80, 20)
            .lblinveff100.Font = New Font("Arial", 9, FontStyle.Regular)
            .lblinveff100.Location = New Point(245, 295)
            .txtInvEff100.Size = New Size(80, 30)
            .txtInvEff100.Location = New Point(390, 290)


            ' Only size and font are set for these four buttons, so they keep whatever positions
            ' they already have.
            .Button4.Size = New Size(137, 72)
            .Button4.Font = New Font("Arial", 9, FontStyle.Regular)
            .btnInsertInverter.Size = New Size(173, 72)
            .btnInsertInverter.Font = New Font("Arial", 9, FontStyle.Regular)
            .Button2.Size = New Size(137, 72)
            .Button2.Font = New Font("Arial", 9, FontStyle.Regular)
            .btnInsertModul.Size = New Size(173, 72)
            .btnInsertModul.Font = New Font("Arial", 9, FontStyle.Regular)
            '####################################################################################
            '################# Modul-DB[Tab 7] Grafischer Modul- bzw. WR-Vergleich ##############
            '####################################################################################
            .btnvergleichDatei1.Location = New Point(0, 8)
            .btnvergleichDatei1.Size = New Size(130, 20)


            .chartVergleich1.Location = New Point(150, 8)
            ' Chart width is width - 200, so 824 for 1024, starting at x 150 and ending at x 974.
            .chartVergleich1.Size = New Size(intaufloesungBreit - 200, 275)

            .btnvergleich1zurück.Location = New Point(0, 215)
            .btnvergleich1zurück.Size = New Size(130, 20)
            .btnvergleich1vor.Location = New Point(0, 245)
            .btnvergleich1vor.Size = New Size(130, 20)

            .cbvergleich1.Location = New Point(0, 32)
            .cbvergleich1.Size = New Size(130, 20)
            ' The group sits under the upper combo box. Its partner gpvergleich2 goes at y 390
            ' under the lower one.
            .gpvergleich1.Location = New Point(0, 62)

            .btnvergleichDatei2.Location = New Point(0, 320)
            .btnvergleichDatei2.Size = New Size(130, 20)

            .cbvergleich2.Location = New Point(0, 350)
            .cbvergleich2.Size = New Size(130, 20)

            .chartVergleich2.Location = New Point(150, 320)
            ' Same width rule as the upper chart, 275 tall from y 320 down to 595.
            .chartVergleich2.Size = New Size(intaufloesungBreit - 200, 275)

            .btnvergleichzurück.Location = New Point(0, 535)
            .btnvergleichzurück.Size = New Size(130, 20)
            .btnvergleich2vor.Location = New Point(0, 570)
            .btnvergleich2vor.Size = New Size(130, 20)

            .gpvergleich2.Location = New Point(0, 390)

        End With
    End Sub

End Class
