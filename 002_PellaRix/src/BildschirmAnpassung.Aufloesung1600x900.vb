' Lays out the frmPellaRix form for a 1600 by 900 screen by setting the position, size, colour,
' font and some captions of controls on its tabs. Some values are fixed pixel numbers and others
' are scaled from the width and height arguments. A few positions are read back from controls
' placed a few lines earlier, so moving a line can change where later controls land. Nothing is
' created or removed, nothing is returned, and the height argument is passed ByRef but only read.
Partial Public Class BildschirmAnpassung
    Inherits Global.PellaRix.frmPellaRix

    ''' <summary>
    ''' Divisions and factors such as 0.35 produce Double values, which are converted to Integer for
    ''' Size and Point with rounding to the nearest value (ties to even), not truncation. The worked
    ''' numbers in the comments below assume width 1600 and height 900.
    ''' </summary>
    Sub auf1600x900(ByVal intaufloesungBreit As Integer, ByRef intAufloesungHoch As Integer)
        ' Every assignment in the block goes to the controls reached through frmPellaRix rather
        ' than through Me.
        With frmPellaRix
            ' The pale yellow ARGB 255,255,170 recurs on the start buttons and the navigation
            ' buttons, so a colour change has to be made in each of those places.
            .tabEingabe.BackColor = Color.FromArgb(255, 255, 170)
            ' At 900 high the tab control is 780 tall from y 45, so its bottom edge is 45 + 900 -
            ' 120 = 825, the same y that PictureBox2 uses further down.
            .Register.Size = New Size(intaufloesungBreit, intAufloesungHoch - 120)
            ' Header width is 1600 / 11 = 145.45, minus 0.75 gives 144.70, and rounding gives 145,
            ' so eleven headers take 1595 pixels.
            .Register.ItemSize = New Size((intaufloesungBreit / 11) - 0.75, 30)
            ' The 45-pixel offset leaves room for PictureBox1, which is 45 tall and sits at the
            ' top.
            .Register.Location = New Point(0, 45)
            ' The bar sits at 900 - 330 = 570.
            .pbdateiladen.Location = New Point(50, intAufloesungHoch - 330)
            .pbdateiladen.Size = New Size(1400, 50)
            .lblStatus_Anzeige.Location = New Point(50, 20)
            .lblStatus_Anzeige.Size = New Size(1400, 50)
            ' Kept 200 pixels from the right edge, which gives x 1400.
            .grpsprache.Location = New Point(intaufloesungBreit - 200, 10)
            ' The four start buttons share x 50 and are 80 pixels apart (Meltevo 80, Messwerte
            ' 160, proopen 240, anlagenueberwachung 320), so each 50-pixel button has a 30-pixel
            ' gap below it.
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
            .dgprojDaten.Location = New Point(0, 0)
            ' dgprojDaten is hidden, and dgvprojDaten2 is the grid placed 30 pixels below
            ' lblprjdaten.
            .dgprojDaten.Visible = False
            .lblprjdaten.Location = New Point(0, 0)
            .dgvprojDaten2.Location = New Point(0, 30)
            ' The width is 1600 / 1.8 = 888.9, which rounds to 889.
            .dgvprojDaten2.Size = New Size(intaufloesungBreit / 1.8, 300)
            ' The top strip is 45 high to match the tab control's y. Both strips are 2000 wide, so
            ' at 1600 they extend past the right edge.
            .PictureBox1.Location = New Point(0, 0)
            .PictureBox1.Size = New Size(2000, 45)
            ' The bottom strip starts at 900 - 75 = 825, exactly where the tab control ends.
            .PictureBox2.Location = New Point(0, intAufloesungHoch - 75)
            .PictureBox2.Size = New Size(2000, 15)
            .txtabgelesen.Size = New Size(intaufloesungBreit, 20)
            ' BringToFront raises the full-width text box above any sibling that overlaps it in
            ' the z-order.
            .txtabgelesen.BringToFront()
            ' At 900 high this button sits at y 630.
            .btnnexteingabe.Location = New Point(1435, intAufloesungHoch - 270)
            .btnnexteingabe.Size = New Size(140, 40)
            .lblueberModuldatenbank.Location = New Point(10, 0)
            .gbmodulsuche.Location = New Point(10, 30)
            ' The width is taken from the height argument and the height from the width argument:
            ' 900 * 0.35 = 315 wide, 1600 * 0.15 = 240 tall.
            .gbmodulsuche.Size = New Size(intAufloesungHoch * 0.35, intaufloesungBreit * 0.15)
            ' The y is 240 + 30 = 270, directly under gbmodulsuche, which spans 30 to 270. Both
            ' lines use the 0.15 factor, so they must change together to stay flush.
            .GrpQualitaet.Location = New Point(10, intaufloesungBreit * 0.15 + 30)
            .GrpQualitaet.Size = New Size(intAufloesungHoch * 0.35, intaufloesungBreit * 0.1)
            ' The y is 1600 * 0.25 + 1600 * 0.1 + 30 = 590. This uses 0.25 where GrpQualitaet uses
            ' 0.15, so the button lands 160 pixels below GrpQualitaet's bottom at 430.
            .btnModulClear.Location = New Point(10, intaufloesungBreit * 0.25 + intaufloesungBreit * 0.1 + 30)
            ' The right-hand column of this tab starts at 1600 * 0.25 = 400. Label24 at y 510 sits
            ' 20 pixels above dgvauswahl.
            .Label25.Location = New Point(intaufloesungBreit * 0.25, 0)
            .Label24.Location = New Point(intaufloesungBreit * 0.25, intAufloesungHoch * 0.5 + 60)
            .dgvdb.Location = New Point(intaufloesungBreit * 0.25, 30)
            ' The width is 1600 - 480 = 1120 (right edge at 1520) and the height is 450, so the
            ' grid spans y 30 to 480. Fill shares column widths, and AllCells lets rows grow to
            ' their content.
            .dgvdb.Size = New Size(intaufloesungBreit - (intaufloesungBreit * 0.3), intAufloesungHoch * 0.5)
            .dgvdb.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvdb.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvdb.BackgroundColor = Color.White
            ' dgvauswahl covers y 530 to 590, and pbmodul below it covers 610 to 650.
            .dgvauswahl.Location = New Point(intaufloesungBreit * 0.25, intAufloesungHoch * 0.5 + 80)
            .dgvauswahl.Size = New Size(intaufloesungBreit - (intaufloesungBreit * 0.3), 60)
            .dgvauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvauswahl.BackgroundColor = Color.White
            .pbmodul.Location = New Point(intaufloesungBreit * 0.25, intAufloesungHoch * 0.5 + 160)
            .pbmodul.Size = New Size(intaufloesungBreit - (intaufloesungBreit * 0.3), 40)
            ' Both navigation buttons of this tab sit at 900 - 220 = 680. Their captions are
            ' overwritten here, replacing whatever text they had before.
            .btnnextmodul.Location = New Point(1435, intAufloesungHoch - 220)
            .btnnextmodul.Text = "zur Inverterauswahl"
            .btnnextmodul.Size = New Size(140, 40)
            .btnpremodul.Location = New Point(10, intAufloesungHoch - 220)
            .btnpremodul.Text = "zur Eingabe"
            .btnpremodul.Size = New Size(140, 40)
            ' The inverter tab repeats the module tab's right column: the grid is 450 - 50 = 400
            ' tall (30 to 430), Label26 is at 460, dgvinverterauswahl 480 to 540, dgvInvModul 560
            ' to 620, and pbinverter 640 to 680.
            .dgvinverter.Location = New Point(intaufloesungBreit * 0.25, 30)
            .dgvinverter.Size = New Size(intaufloesungBreit - intaufloesungBreit * 0.3, intAufloesungHoch * 0.5 - 50)
            .dgvinverter.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvinverter.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvinverter.BackgroundColor = Color.White
            .dgvinverterauswahl.Location = New Point(intaufloesungBreit * 0.25, intAufloesungHoch * 0.5 + 30)
            .dgvinverterauswahl.Size = New Size(intaufloesungBreit - intaufloesungBreit * 0.3, 60)
            .dgvinverterauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvinverterauswahl.BackgroundColor = Color.White
            .dgvInvModul.Location = New Point(intaufloesungBreit * 0.25, intAufloesungHoch * 0.5 + 110)
            .dgvInvModul.Size = New Size(intaufloesungBreit - intaufloesungBreit * 0.3, 60)
            .dgvInvModul.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .pbinverter.Location = New Point(intaufloesungBreit * 0.25, intAufloesungHoch * 0.5 + 190)
            .pbinverter.Size = New Size(intaufloesungBreit - intaufloesungBreit * 0.3, 40)
            ' This button is placed at y 900 - 400 = 500 and keeps its existing size.
            .btninvClear.Location = New Point(0, intAufloesungHoch - 400)
            ' The inverter navigation buttons sit at 900 - 230 = 670, ten pixels higher than the
            ' module tab's pair.
            .btnnextinverter.Location = New Point(1435, intAufloesungHoch - 230)
            .btnnextinverter.Size = New Size(140, 40)
            .btnnextinverter.Text = "zur Berechnung"
            .btnpreinverter.Location = New Point(0, intAufloesungHoch - 230)
            .btnpreinverter.Size = New Size(140, 40)
            .btnpreinverter.Text = "zur Modulauswahl"
            .grpInvknown.Location = New Point(0, 30)
            ' The size is 900 * 0.4 = 360 by 240. grpInverterunknown starts at 240 + 60 = 300,
            ' which leaves a 30-pixel gap under this group's bottom at 270.
            .grpInvknown.Size = New Size(intAufloesungHoch * 0.4, intaufloesungBreit * 0.15)
            .grpInverterunknown.Location = New Point(0, intaufloesungBreit * 0.15 + 60)
            .grpInverterunknown.Size = New Size(intAufloesungHoch * 0.4, intaufloesungBreit * 0.1)
            .Label4.Location = New Point(0, 0)
            .Label28.Location = New Point(intaufloesungBreit * 0.25, 0)
            .Label26.Location = New Point(intaufloesungBreit * 0.25, intAufloesungHoch * 0.5 + 10)
            ' The calculation column uses only fixed numbers and is 500 wide: grpVerluste 30 to
            ' 220, grpAufstellung 230 to 420, this button 430 to 530, and the progress bar 560 to
            ' 610.
            .btnBerechnung.Location = New Point(0, 430)
            .btnBerechnung.Font = New System.Drawing.Font("Arial", 16, Drawing.FontStyle.Bold)
            .btnBerechnung.Size = New Size(500, 100)
            .Fortschrittsleiste.Location = New Point(0, 560)
            .Fortschrittsleiste.Size = New Size(500, 50)
            .grpVerluste.Location = New Point(0, 30)
            .grpVerluste.Size = New Size(500, 190)
            .grpAufstellung.Location = New Point(0, 230)
            .grpAufstellung.Size = New Size(500, 190)
            .Label5.Location = New Point(0, 0)
            .Label5.Size = New Size(125, 25)
            ' The y is 900 - 340 = 560.
            .btnprecalc.Location = New Point(0, intAufloesungHoch - 340)
            .btnprecalc.Size = New Size(140, 40)
            .Label6.Location = New Point(0, 0)
            .dgSmaltable2.Location = New Point(0, 30)
            ' The height is 900 * 0.8 = 720, and the width is fixed.
            .dgSmaltable2.Size = New Size(1060, intAufloesungHoch * 0.8)
            ' The x is 1600 * 0.7 + 135 = 1255. The controls down to grpanzeigeds use the same
            ' expression, so they line up in one column.
            .grpexportfile.Location = New Point(intaufloesungBreit * 0.7 + 135, 30)
            .grpexportfile.Size = New Size(187, 160)
            .grpinvvalue.Location = New Point(1185, 12)
            ' This reads grpexportfile's y, which was just set, giving 30 + 180 = 210, 20 pixels
            ' under the group's bottom. This line must stay after the one that places
            ' grpexportfile.
            .Wertefortschritt.Location = New Point(intaufloesungBreit * 0.7 + 135, .grpexportfile.Location.Y + 180)
            .Wertefortschritt.Size = New Size(187, 10)
            .Wertefortschritt.Visible = False
            ' Label7, blanked with spaces and painted IndianRed, becomes a 60 by 20 colour block
            ' at y 230. lblgele starts at x + 195, just right of the block, as its caption.
            .Label7.Visible = True
            .Label7.Location = New Point(intaufloesungBreit * 0.7 + 135, .Wertefortschritt.Location.Y + 20)
            .Label7.Size = New Size(60, 20)
            .Label7.Text = "             "
            .Label7.BackColor = Color.IndianRed
            .lblgele.Size = New Size(60, 15)
            .lblgele.BackColor = Color.Transparent
            ' The 15-high caption sits 3 pixels lower than the 20-high block, which roughly
            ' centres it: (20 - 15) / 2 = 2.5.
            .lblgele.Location = New Point(intaufloesungBreit * 0.7 + 195, .Wertefortschritt.Location.Y + 23)
            ' lblberechnet becomes a second blank colour block, painted green, paired with the
            ' caption lblberech.
            .lblberechnet.Text = "             "
            .lblberechnet.BackColor = Color.LightGreen
            .lblberech.Size = New Size(60, 15)
            .lblberech.BackColor = Color.Transparent
            ' lblberech and lblberechnet are placed relative to lblgelesen, which is never moved
            ' in this method. Whatever position lblgelesen already has therefore decides theirs:
            ' the block at its Y + 100 and the caption at Y + 103.
            .lblberech.Location = New Point(intaufloesungBreit * 0.7 + 195, .lblgelesen.Location.Y + 103)
            .lblberechnet.Location = New Point(intaufloesungBreit * 0.7 + 135, .lblgelesen.Location.Y + 100)
            .lblberechnet.Size = New Size(60, 15)
            .lblgelesen.BackColor = Color.LightSteelBlue
            ' This reads lblberechnet's y after it was set above and adds 120, so it depends on
            ' lblgelesen's current y as well.
            .grpanzeigeds.Location = New Point(intaufloesungBreit * 0.7 + 135, .lblberechnet.Location.Y + 120)
            .grpanzeigeds.Size = New Size(220, 185)
            ' Captions come from res.Read_ResX for the current language and a numeric index.
            ' btnFwd and btnfwd2 share index 443, and btnRwd and btnrwd2 share 444, so each pair
            ' shows the same text.
            .btnFrwd.Text = res.Read_ResX(language, 534)
            .btnRwd.Text = res.Read_ResX(language, 444)
            .btnFfwd.Text = res.Read_ResX(language, 533)
            .btnFwd.Text = res.Read_ResX(language, 443)
            .btnfwd2.Text = res.Read_ResX(language, 443)
            .btnrwd2.Text = res.Read_ResX(language, 444)

            ' btnRwd is hidden but is still sized, placed and styled below, so making it visible
            ' again later shows it in this layout.
            .btnRwd.Visible = False
            ' All six navigation buttons sit at y 900 - 85 = 815 and are 20 tall, so they span 815
            ' to 835 and overlap the bottom strip that starts at 825. The x values are 0, 300,
            ' 1200 and 1450.
            .btnFwd.Location = New Point(1450, intAufloesungHoch - 85)
            .btnFwd.Size = New Size(160, 20)
            .btnFwd.BackColor = Color.FromArgb(255, 255, 170)
            .btnFwd.Font = New System.Drawing.Font("Arial", 9, Drawing.FontStyle.Bold)
            .btnRwd.Location = New Point(0, intAufloesungHoch - 85)
            .btnRwd.Size = New Size(160, 20)
            .btnRwd.BackColor = Color.FromArgb(255, 255, 170)
            .btnRwd.Font = New System.Drawing.Font("Arial", 9, Drawing.FontStyle.Bold)
            .btnFrwd.Location = New Point(300, intAufloesungHoch - 85)
            .btnFrwd.Size = New Size(160, 20)
            .btnFrwd.BackColor = Color.FromArgb(255, 255, 170)
            .btnFrwd.Font = New System.Drawing.Font("Arial", 9, Drawing.FontStyle.Bold)
            .btnFfwd.Location = New Point(1200, intAufloesungHoch - 85)
            .btnFfwd.Size = New Size(160, 20)
            .btnFfwd.BackColor = Color.FromArgb(255, 255, 170)
            .btnFfwd.Font = New System.Drawing.Font("Arial", 9, Drawing.FontStyle.Bold)
            ' btnfwd2 gets exactly the same coordinates as btnFwd, and btnrwd2 the same as btnRwd.
            .btnfwd2.Location = New Point(1450, intAufloesungHoch - 85)
            .btnfwd2.Size = New Size(160, 20)
            .btnfwd2.BackColor = Color.FromArgb(255, 255, 170)
            .btnfwd2.Font = New System.Drawing.Font("Arial", 9, Drawing.FontStyle.Bold)
            .btnrwd2.Location = New Point(0, intAufloesungHoch - 85)
            .btnrwd2.Size = New Size(160, 20)
            .btnrwd2.BackColor = Color.FromArgb(255, 255, 170)
            .btnrwd2.Font = New System.Drawing.Font("Arial", 9, Drawing.FontStyle.Bold)

            ' The chart is 1500 by 580 at (50, 30), so its bottom is at 610. GrpAxe2 starts at x
            ' 1600 / 5 = 320 and y 600, and grpanzeige is placed at (650, 650).
            .ChartImpp.Size = New Size(intaufloesungBreit - 100, intAufloesungHoch - 320)
            .ChartImpp.Location = New Point(50, 30)
            .GrpAxe2.Location = New Point(intaufloesungBreit / 5, intAufloesungHoch - 300)
            .GrpAxe2.Size = New Size(940, 50)
            .grpanzeige.Location = New Point(650, intAufloesungHoch - 250)

            'Übersicht1
            .dgResultPartTable.Location = New Point(0, 0)
            ' This table and the next one are sized to the full 1600 by 900 from the origin.
            .dgResultPartTable.Size = New Size(intaufloesungBreit, intAufloesungHoch)


            'Übersicht2
            .dgResultAllTable.Location = New Point(0, 0)
            .dgResultAllTable.Size = New Size(intaufloesungBreit, intAufloesungHoch)


            'Eingabe neues Modul/Inverter
            .grpinsertInverter.Location = New Point(532, 6)
            ' The two entry groups sit side by side and are each 555 tall: the module group spans
            ' x 1 to 526 and the inverter group x 532 to 1168.
            .grpinsertInverter.Size = New Size(636, 555)
            .grpInsertModul.Location = New Point(1, 6)
            .grpInsertModul.Size = New Size(525, 555)
            .Label1.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label1.Location = New Point(7, 413)
            .Label1.Size = New Size(80, 20)
            .Label2.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label2.Location = New Point(12, 413)
            .Label2.Size = New Size(80, 20)
            ' The module form uses a grid: inputs at x 9 (120 wide) with labels at 135, and inputs
            ' at x 445 (70 wide) with labels at 280. Rows step 50 pixels from y 40, and each label
            ' sits 5 pixels below its input.
            .txtModulManufacturer.Size = New Size(120, 30)
            .txtModulManufacturer.Location = New Point(9, 40)

            ' Label71's location is assigned twice, so only the second value, (135, 45), remains
            ' after the method runs.
            .Label71.Location = New Point(138, 52)
            .Label71.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label71.Location = New Point(135, 45)
            .Label59.Size = New Size(80, 20)
            .Label59.Location = New Point(135, 95)
            .Label59.Font = New System.Drawing.Font("Arial", 11, FontStyle.Bold)
            .txtModulName.Size = New Size(120, 30)
            .txtModulName.Location = New Point(9, 90)

            .Label65.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label65.Location = New Point(135, 145)
            .Label65.Size = New Size(80, 20)
            .cbModulCellType.Size = New Size(120, 32)
            .cbModulCellType.Location = New Point(9, 140)

            .lblModuleff.Size = New Size(80, 20)
            .lblModuleff.Location = New Point(135, 195)
            .lblModuleff.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .numinsertModuleff.Size = New Size(120, 30)
            .numinsertModuleff.Location = New Point(9, 190)

            .Label68.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label68.Size = New Size(80, 20)
            .Label68.Location = New Point(135, 245)
            .numinsertModulnompower.Size = New Size(120, 30)
            .numinsertModulnompower.Location = New Point(9, 240)

            .Label70.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label70.Size = New Size(80, 20)
            .Label70.Location = New Point(135, 295)
            .numinsertModulvmpp.Size = New Size(120, 30)
            .numinsertModulvmpp.Location = New Point(9, 290)
            .Label67.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label67.Size = New Size(80, 20)
            .Label67.Location = New Point(135, 345)
            .numinsertModulimpp.Size = New Size(120, 30)
            .numinsertModulimpp.Location = New Point(9, 340)
            .Label61.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label61.Size = New Size(80, 20)
            .Label61.Location = New Point(280, 45)
            .numinsertModulisc.Size = New Size(70, 30)
            .numinsertModulisc.Location = New Point(445, 40)
            .Label64.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label64.Size = New Size(80, 20)
            .Label64.Location = New Point(280, 95)
            .numinsertModulvoc.Size = New Size(70, 30)
            .numinsertModulvoc.Location = New Point(445, 90)
            .Label63.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label63.Size = New Size(80, 20)
            .Label63.Location = New Point(280, 145)
            .numinsertModulcoevolt.Size = New Size(70, 30)
            .numinsertModulcoevolt.Location = New Point(445, 140)
            .Label69.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label69.Size = New Size(80, 20)
            .Label69.Location = New Point(280, 195)
            .numinsertModulcoecurr.Size = New Size(70, 30)
            .numinsertModulcoecurr.Location = New Point(445, 190)
            .Label66.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label66.Size = New Size(80, 20)
            .Label66.Location = New Point(280, 245)
            .numinsertModulleng.Size = New Size(70, 30)
            ' The length and width inputs use the same y as their labels (245 and 295), unlike the
            ' other rows, where the input is 5 pixels higher.
            .numinsertModulleng.Location = New Point(445, 245)
            .Label62.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Label62.Size = New Size(80, 20)
            .Label62.Location = New Point(280, 295)
            .numinsertModulwidth.Size = New Size(70, 30)
            .numinsertModulwidth.Location = New Point(445, 295)

            ' The inverter form uses the same left grid (inputs at 9, labels at 135, rows 40 to
            ' 290). The efficiency fields use labels at x 354 with 80-wide text boxes at x 512.
            .lblinvhersteller.Size = New Size(80, 20)
            .lblinvhersteller.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .lblinvhersteller.Location = New Point(135, 45)
            .txtinvhersteller.Size = New Size(120, 30)
            .txtinvhersteller.Location = New Point(9, 40)
            .lblinvname.Size = New Size(80, 20)
            .lblinvname.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .lblinvname.Location = New Point(135, 95)
            .txtinvname.Size = New Size(120, 30)
            .txtinvname.Location = New Point(9, 90)
            .lblinvNomPower.Size = New Size(80, 20)
            .lblinvNomPower.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .lblinvNomPower.Location = New Point(135, 145)
            .numinvnomPower.Size = New Size(120, 30)
            .numinvnomPower.Location = New Point(9, 140)
            .lblinvmppTo.Size = New Size(80, 20)
            .lblinvmppTo.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .lblinvmppTo.Location = New Point(135, 195)
            .numInvMppto.Size = New Size(120, 30)
            .numInvMppto.Location = New Point(9, 190)
            .lblivMppFrom.Size = New Size(80, 20)
            .lblivMppFrom.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .lblivMppFrom.Location = New Point(135, 245)
            .numInvMppfrom.Size = New Size(120, 30)
            .numInvMppfrom.Location = New Point(9, 240)
            .lblinvInputVoltage.Size = New Size(80, 20)
            .lblinvInputVoltage.Location = New Point(135, 295)
            .lblinvInputVoltage.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .numInvInputV.Size = New Size(120, 30)
            .numInvInputV.Location = New Point(9, 290)
            .lblinveff5.Size = New Size(80, 20)
            .lblinveff5.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .lblinveff5.Location = New Point(354, 45)
            .txtInvEff5.Size = New Size(80, 30)
            .txtInvEff5.Location = New Point(512, 40)

            .lblinveff10.Size = New Size(80, 20)
            .lblinveff10.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .lblinveff10.Location = New Point(354, 95)
            .txtInvEff10.Size = New Size(80, 30)
            .txtInvEff10.Location = New Point(512, 90)

            .lblinveff20.Size = New Size(80, 20)
            .lblinveff20.Location = New Point(354, 145)
            .lblinveff20.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .txtInvEff20.Size = New Size(80, 30)
            .txtInvEff20.Location = New Point(512, 140)

            .lblinveff30.Size = New Size(80, 20)
            .lblinveff30.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .lblinveff30.Location = New Point(354, 195)
            .txtInvEff30.Size = New Size(80, 30)
            .txtInvEff30.Location = New Point(512, 190)

            .lblinveff50.Size = New Size(80, 20)
            .lblinveff50.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .lblinveff50.Location = New Point(354, 245)
            .txtInvEff50.Size = New Size(80, 30)
            .txtInvEff50.Location = New Point(512, 240)

            .lblinveff100.Size = New Size(80, 20)
            .lblinveff100.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .lblinveff100.Location = New Point(354, 295)
            .txtInvEff100.Size = New Size(80, 30)
            .txtInvEff100.Location = New Point(512, 290)
            ' These four buttons only get a size and a font, so their positions stay wherever they
            ' already are.
            .Button4.Size = New Size(137, 72)
            .Button4.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .btnInsertInverter.Size = New Size(173, 72)
            .btnInsertInverter.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .Button2.Size = New Size(137, 72)
            .Button2.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
            .btnInsertModul.Size = New Size(173, 72)
            .btnInsertModul.Font = New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)

            'Vergleichsplots
            .btnvergleichDatei1.Location = New Point(0, 10)
            .btnvergleichDatei1.Size = New Size(130, 20)
            .chartVergleich1.Location = New Point(150, 10)
            .chartVergleich1.Size = New Size(intaufloesungBreit - 200, 340)
            ' In the first panel the controls run top to bottom as the file button at 10, the
            ' combo at 60, vor at 100, zurück at 160 and the group at 190.
            .btnvergleich1zurück.Location = New Point(0, 160)
            .btnvergleich1zurück.Size = New Size(130, 20)
            .btnvergleich1vor.Location = New Point(0, 100)
            .btnvergleich1vor.Size = New Size(130, 20)
            .cbvergleich1.Location = New Point(0, 60)
            .cbvergleich1.Size = New Size(130, 20)
            .gpvergleich1.Location = New Point(0, 190)
            ' The second panel's controls sit at 360, 400, 430, 490 and 540. The shifts from the
            ' first panel are 350, 340, 330, 330 and 350, not one uniform offset, so moving one
            ' panel needs each value adjusted.
            .btnvergleichDatei2.Location = New Point(0, 360)
            .btnvergleichDatei2.Size = New Size(130, 20)
            .cbvergleich2.Location = New Point(0, 400)
            .cbvergleich2.Size = New Size(130, 20)
            .chartVergleich2.Location = New Point(150, 360)
            .chartVergleich2.Size = New Size(intaufloesungBreit - 200, 340)
            .btnvergleichzurück.Location = New Point(0, 490)
            .btnvergleichzurück.Size = New Size(130, 20)
            .btnvergleich2vor.Location = New Point(0, 430)
            .btnvergleich2vor.Size = New Size(130, 20)
            .gpvergleich2.Location = New Point(0, 540)

        End With
    End Sub

End Class
