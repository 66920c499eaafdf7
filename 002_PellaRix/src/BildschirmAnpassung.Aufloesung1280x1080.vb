' Lays out every control of frmPellaRix for a 1280 by 1080 screen by writing fixed positions,
' sizes, colours, fonts and some captions onto the form's default instance. The passed width and
' height drive only some values, such as tab size, grid heights, chart sizes and the bottom
' navigation row, while most coordinates are fixed pixels tuned for this resolution. Several
' positions are read from controls moved earlier in the same call, so the order of the assignments
' matters. Option Strict Off lets a Size be assigned to a Location without an explicit conversion.
Option Strict Off
Option Explicit On

Partial Public Class BildschirmAnpassung
  Inherits PellaRix.frmPellaRix

  ''' <summary>
  ''' Expects intaufloesungBreit and intAufloesungHoch to be the target width and height in pixels;
  ''' the fixed coordinates below assume 1280 by 1080, so other values only move the derived
  ''' controls while the rest keep their places.
  ''' </summary>
  Sub auf1280x1080(ByVal intaufloesungBreit As Integer, ByVal intAufloesungHoch As Integer)
		' Members with a leading dot act on the frmPellaRix form instance. Names used without a
		' dot, such as lblgelesen, are read from this class's own inherited members, so positions
		' derived from them follow those controls.
		With frmPellaRix

			' FromArgb with three arguments gives an opaque colour; the same RGB 255, 255, 170 is
			' reused for the four project buttons below, so changing the shade means editing every
			' copy.
			.tabEingabe.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(170, Byte), Integer))

			'AREA: MODULDATENBANK

			' FRAMEGRÖSSE ANPASSEN
			.Register.Size = New Size(intaufloesungBreit, intAufloesungHoch - 160)
			' The "/" operator yields a Double and CInt rounds to the nearest integer; for 1280
			' the tab width is CInt(116.36 - 0.75) = CInt(115.61) = 116, with a fixed tab height
			' of 30.
			.Register.ItemSize = New Size(CInt(intaufloesungBreit / 11 - 0.75), 30)
			' The tab control starts at y 65, right under PictureBox1, which is 65 px high; with a
			' height of 1080 - 160 = 920 its bottom edge lands at 985.
			.Register.Location = New System.Drawing.Point(0, 65)

			'FORTSCHRITTSBALKEN ANPASSEN
			.pbdateiladen.Location = New System.Drawing.Point(50, intAufloesungHoch - 330)
			' Fixed 1100 px width starting at x 50, so the bar ends at 1150; its y is 1080 - 330 =
			' 750 for this height.
			.pbdateiladen.Size = New System.Drawing.Size(1100, 50)

			'DATEINAME ANZEIGE ANPASSEN
			.lblStatus_Anzeige.Location = New System.Drawing.Point(50, 20)
			' Shares the bar's x and width, keeping the status text and the progress bar aligned.
			.lblStatus_Anzeige.Size = New System.Drawing.Size(1100, 50)

			'BUTTONS PROJEKTDATEIEN ANPASSEN
			.btnproopen.Location = New System.Drawing.Point(50, 240)
			' The project buttons are stacked 80 px apart (Meltevo 80, Messwerte 160, proopen 240,
			' anlagenueberwachung 320); with a height of 50 each, this leaves 30 px between them.
			.btnMesswerte_einlesen.Location = New System.Drawing.Point(50, 160)
			.btnMeltevo_auslesen.Location = New System.Drawing.Point(50, 80)
			.btnanlagenueberwachung.Location = New System.Drawing.Point(50, 320)

			.btnproopen.Size = New System.Drawing.Size(200, 50)
			.btnproopen.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(170, Byte), Integer))

			.btnMesswerte_einlesen.Size = New System.Drawing.Size(200, 50)
			.btnMesswerte_einlesen.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(170, Byte), Integer))

			.btnMeltevo_auslesen.Size = New System.Drawing.Size(200, 50)
			.btnMeltevo_auslesen.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(170, Byte), Integer))

			.btnanlagenueberwachung.Size = New System.Drawing.Size(200, 50)
			.btnanlagenueberwachung.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(170, Byte), Integer))

			.dgprojDaten.Location = New System.Drawing.Point(0, 0)
			' dgprojDaten is hidden; dgvprojDaten2 below takes its place under lblprjdaten at y
			' 30.
			.dgprojDaten.Visible = False

			'DATA GRID UND LABEL KOMMENE ÜBER
			.lblprjdaten.Location = New System.Drawing.Point(0, 0)
			.dgvprojDaten2.Location = New System.Drawing.Point(0, 30)
			' For 1280 the grid is CInt(711.1) = 711 px wide and keeps a fixed height of 300.
			.dgvprojDaten2.Size = New System.Drawing.Size(CInt(intaufloesungBreit / 1.8), 300)

			' PELLARIX LOGO AREA PROJEKTEINGABE
			.PictureBox1.Location = New System.Drawing.Point(0, 0)
			' A 2000 px width is larger than the 1280 width passed in, so the logo strip spans the
			' full width.
			.PictureBox1.Size = New System.Drawing.Size(2000, 65)

			'OBERER ROTER RAHMEN AREA PROJEKTEINGABE
			.PictureBox2.Location = New System.Drawing.Point(0, intAufloesungHoch - 95)
			' The y of 1080 - 95 = 985 matches the bottom edge of Register, so this strip starts
			' exactly where the tab control ends.
			.PictureBox2.Size = New System.Drawing.Size(2000, 30)

			'UNTERER ROTER RAHMEN AREA PROJEKTEINGABE
			.PictureBox2.Size = New System.Drawing.Size(2000, 15)

			'VARIABLEN( ABGELESENE WERTE VON ABLAGEN)
			.txtabgelesen.Size = New System.Drawing.Size(intaufloesungBreit, 12)

			' BUTTON WEITER ZU MODULDATENBANK
			.btnnexteingabe.Location = New System.Drawing.Point(1100, 725)
			' The same point and size are also used by btnnextmodul and btnnextinverter, so the
			' forward buttons line up with each other.
			.btnnexteingabe.Size = New System.Drawing.Size(140, 40)

			'UEBERSCHRFT
			.lblueberModuldatenbank.Location = New System.Drawing.Point(0, 0)


			' MODULSUCHE
			.gbmodulsuche.Location = New System.Drawing.Point(0, 20)
			' gbmodulsuche runs from y 20 to 230, and GrpQualitaet starts 5 px lower at 235 and
			' ends at 390.
			.gbmodulsuche.Size = New System.Drawing.Size(300, 210)

			' QUALITÄTSKLASSE
			.GrpQualitaet.Location = New System.Drawing.Point(0, 235)
			.GrpQualitaet.Size = New System.Drawing.Size(300, 155)

			' CLEAR BUTTON
			.btnModulClear.Location = New System.Drawing.Point(0, 560)

			' DB HEADER

			.Label25.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.25), 0)

			' AUSWAHL HEADER
			.Label24.Location = New System.Drawing.Point(338, 540)

			'MODULDATA GRID
			.dgvdb.Location = New System.Drawing.Point(342, 20)
			' Starts at x 342, to the right of the 300 px search groups, and ends at 1232; the
			' height is half the screen, 540 for 1080.
			.dgvdb.Size = New System.Drawing.Size(890, CInt(intAufloesungHoch * 0.5))
			' Fill spreads the columns over the fixed 890 px width, so no horizontal scrollbar
			' appears while the columns fit.
			.dgvdb.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
			.dgvdb.BackgroundColor = Color.White

			'AUSWAHL DATA GRID
			.dgvauswahl.Location = New Drawing.Size(342, 560)
			.dgvauswahl.Size = New System.Drawing.Size(890, 80)
			.dgvauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
			.dgvauswahl.BackgroundColor = Color.White

			'FORTSCHRITTSLEISTE
			.pbmodul.Location = New System.Drawing.Point(342, 650)
			' Stacks below dgvauswahl (560 to 640) at 650 to 690, leaving room for the buttons at
			' y 725.
			.pbmodul.Size = New System.Drawing.Size(890, 40)

			' btn NEXT MODUL
			.btnnextmodul.Location = New System.Drawing.Point(1100, 725)
			' This caption is fixed text here, unlike the btnFwd group further down, which reads
			' its captions through res.Read_ResX.
			.btnnextmodul.Text = "zur Inverterauswahl"
			.btnnextmodul.Size = New System.Drawing.Size(140, 40)

			'btn PRE MODUL
			.btnpremodul.Location = New System.Drawing.Point(0, 725)
			.btnpremodul.Text = "zur Eingabe"
			.btnpremodul.Size = New System.Drawing.Size(140, 40)

			'READ ONLY MODUL DATA GRID
			.dgvinverter.Location = New System.Drawing.Point(342, 20)
			' For 1080 the height is CInt(540 - 60) = 480, so this grid is 60 px shorter than
			' dgvdb.
			.dgvinverter.Size = New System.Drawing.Size(890, CInt(intAufloesungHoch * 0.5 - 60))
			.dgvinverter.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
			' AllCells makes each row grow to fit its tallest cell.
			.dgvinverter.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
			.dgvinverter.BackgroundColor = Color.White

			'AUSWAHL DATA GRID
			.dgvinverterauswahl.Location = New System.Drawing.Point(342, 490)
			.dgvinverterauswahl.Size = New System.Drawing.Size(890, 70)
			.dgvinverterauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill


			'INV-MODUL DATA GRID
			.dgvInvModul.Location = New Drawing.Size(342, 570)
			.dgvInvModul.Size = New System.Drawing.Size(890, 70)
			.dgvInvModul.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

			.dgvinverterauswahl.BackgroundColor = Color.White

			'FORTSCHRITTSLEISTE
			.pbinverter.Location = New System.Drawing.Point(342, 645)
			.pbinverter.Size = New System.Drawing.Size(890, 40)

			'CLEAR BUTTON
			.btninvClear.Location = New System.Drawing.Point(0, 560)

			'btn NEXT INVERTER
			.btnnextinverter.Location = New System.Drawing.Point(1100, 725)
			.btnnextinverter.Size = New System.Drawing.Size(140, 40)
			.btnnextinverter.Text = "zur Berechnung"

			'btn PRE MODUL
			.btnpreinverter.Location = New System.Drawing.Point(0, 725)
			.btnpreinverter.Size = New System.Drawing.Size(140, 40)
			.btnpreinverter.Text = "zur Modulauswahl"


			'INV KOMPLETT BEKANNT
			.grpInvknown.Location = New System.Drawing.Point(0, 30)
			' grpInvknown covers y 30 to 270, and grpInverterunknown starts 10 px lower at 280.
			.grpInvknown.Size = New System.Drawing.Size(330, 240)

			'UNBEKANNTE WERTE
			.grpInverterunknown.Location = New System.Drawing.Point(0, 280)
			.grpInverterunknown.Size = New System.Drawing.Size(330, 145)

			' HEADER EINGABE MODUL BESCHREIBUNG
			.Label4.Location = New System.Drawing.Point(0, 0)

			' HEADER MODUL DATENBANK
			.Label28.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.25), 0)

			'HEADER
			.Label26.Location = New System.Drawing.Point(338, 470)


			' btn BERECHNUNG
			.btnBerechnung.Location = New System.Drawing.Point(0, 420)
			' Sits at y 420, directly below grpAufstellung, which covers 230 to 420.
			.btnBerechnung.Size = New System.Drawing.Size(500, 100)

			'FORTSCHRITTSLEISTE
			.Fortschrittsleiste.Location = New System.Drawing.Point(150, 560)
			.Fortschrittsleiste.Size = New System.Drawing.Size(400, 30)

			'GROUP INV VERLUSTE
			.grpVerluste.Location = New System.Drawing.Point(0, 30)
			' The two 500 px groups are stacked with a 10 px gap (30 to 220 and 230 to 420).
			.grpVerluste.Size = New System.Drawing.Size(500, 190)

			'GRUPPE AUFSTELLUNG
			.grpAufstellung.Location = New System.Drawing.Point(0, 230)
			.grpAufstellung.Size = New System.Drawing.Size(500, 190)

			'HEADER
			.Label5.Location = New System.Drawing.Point(0, 0)
			.Label5.Size = New System.Drawing.Size(125, 25)

			' btn Jahressumme
			.btnprecalc.Location = New System.Drawing.Point(0, 560)
			.btnprecalc.Size = New System.Drawing.Size(140, 40)


			.Label6.Location = New System.Drawing.Point(0, 0)
			' lower Beschrieb u. text
			.lbllowbesch.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 180), lblgelesen.Location.Y + 343)
			' The description labels sit at the middle of the width plus 180 (820 for 1280), and
			' the text labels at the middle plus 30 (670); the y comes from this class's
			' lblgelesen plus 343, with the next pairs 30 px further down each.
			.lblLowtext.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 30), lblgelesen.Location.Y + 343)

			' ok Beschrieb u. text
			.lblokbesch.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 180), lblgelesen.Location.Y + 373)
			.Lbloktext.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 30), lblgelesen.Location.Y + 373)

			' high Beschrieb u. text
			.lblhighbesch.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 180), lblgelesen.Location.Y + 403)
			.lblHightext.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 30), lblgelesen.Location.Y + 403)

			'DATAGRID
			.dgSmaltable2.Location = New System.Drawing.Point(0, 30)
			' For 1280 by 1080 the requested size is 640 by 864.
			.dgSmaltable2.Size = New System.Drawing.Size(CInt(intaufloesungBreit * 0.5), CInt(intAufloesungHoch * 0.8))
			' The maximum of 960 by 810 is below the requested height of 864, and WinForms shrinks
			' a control to its MaximumSize, so the grid ends up 810 px high.
			.dgSmaltable2.MaximumSize = New System.Drawing.Size(CInt(intaufloesungBreit * 0.75), CInt(intAufloesungHoch * 0.75))

			'GRUPPE EXPORT
			.grpexportfile.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 30), 30)
			' Starts 30 px right of the middle of the width (670 for 1280), next to dgSmaltable2,
			' which ends at 640.
			.grpexportfile.Size = New System.Drawing.Size(170, 150)

			'FORTSCHRITTSLEISTE
			.Wertefortschritt.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 160), .grpexportfile.Location.Y + 250)
			' The y is read from grpexportfile just after that group is placed, so 30 + 250 = 280;
			' placing the group later would leave this bar at the old offset.
			.Wertefortschritt.Size = New System.Drawing.Size(160, 10)
			.Wertefortschritt.Visible = False

			.Label7.Visible = True
			.Label7.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 30), lblgelesen.Location.Y + 103)
			.Label7.Size = New System.Drawing.Size(60, 15)
			.Label7.Text = "             "
			' A blank caption of spaces in a 60 by 15 box shows only the coloured background;
			' lblgele is placed 70 px to its right at the same y.
			.Label7.BackColor = System.Drawing.Color.IndianRed

			.lblgele.Size = New System.Drawing.Size(60, 15)
			.lblgele.BackColor = System.Drawing.Color.Transparent
			.lblgele.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 100), lblgelesen.Location.Y + 103)

			.lblberechnet.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 30), lblgelesen.Location.Y + 50)
			.lblberechnet.Size = New System.Drawing.Size(60, 15)
			.lblberechnet.Text = "             "
			.lblberech.Size = New System.Drawing.Size(60, 15)
			' lblberech sits 3 px lower than lblberechnet (y + 53 against y + 50), next to the
			' green block that starts 70 px to its left.
			.lblberech.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 100), lblgelesen.Location.Y + 53)
			.lblberechnet.BackColor = System.Drawing.Color.LightGreen

			' DATENEXPORT
			.grpanzeigeds.Location = New System.Drawing.Point(CInt(intaufloesungBreit * 0.5 + 30), .lblberechnet.Location.Y + 103)
			' Its y is lblberechnet's new y plus 103, which is lblgelesen's y plus 153, so it has
			' to follow the lblberechnet assignment above.
			.grpanzeigeds.Size = New System.Drawing.Size(200, 165)

			'btn Teilergebnisse
			.btnFrwd.Text = res.Read_ResX(language, 534)
			' The captions come from res.Read_ResX with the current language value and a fixed
			' number; btnFwd and btnfwd2 share 443, btnRwd and btnrwd2 share 444, so each pair
			' shows the same text.
			.btnRwd.Text = res.Read_ResX(language, 444)
			'btn Ergebnisse
			.btnFfwd.Text = res.Read_ResX(language, 533)
			.btnFwd.Text = res.Read_ResX(language, 443)
			.btnfwd2.Text = res.Read_ResX(language, 443)
			.btnrwd2.Text = res.Read_ResX(language, 444)
			' The navigation buttons sit 80 px above the given height, at 1000 for 1080 rows.
			' Their x positions are fixed pixel values that do not scale with the width; the forward
			' buttons take the places of the 1280x800 layout, inside the 1280 px.
			.btnFwd.Location = New System.Drawing.Point(1050, intAufloesungHoch - 80)
			.btnFwd.Size = New System.Drawing.Size(160, 20)
			.btnRwd.Location = New System.Drawing.Point(0, intAufloesungHoch - 80)
			.btnRwd.Size = New System.Drawing.Size(160, 20)
			.btnFrwd.Location = New System.Drawing.Point(300, intAufloesungHoch - 80)
			.btnFrwd.Size = New System.Drawing.Size(160, 20)
			.btnFfwd.Location = New System.Drawing.Point(850, intAufloesungHoch - 80)
			' Left to right, the row is btnRwd at 0, btnFrwd at 300, btnFfwd at 850 and btnFwd at
			' 1050; with 160 px each, the last one ends at 1210.
			.btnFfwd.Size = New System.Drawing.Size(160, 20)

			.btnfwd2.Location = New System.Drawing.Point(1050, intAufloesungHoch - 80)
			.btnfwd2.Size = New System.Drawing.Size(160, 20)
			.btnrwd2.Location = New System.Drawing.Point(0, intAufloesungHoch - 80)
			' btnfwd2 and btnrwd2 repeat the points and sizes of btnFwd and btnRwd.
			.btnrwd2.Size = New System.Drawing.Size(160, 20)

			' For 1280 by 1080 the chart is 1180 by 730; at x 50 this leaves 50 px on each side,
			' and its bottom at 760 is where GrpAxe2 begins.
			.ChartImpp.Size = New Size(intaufloesungBreit - 100, intAufloesungHoch - 350)
			.ChartImpp.Location = New System.Drawing.Point(50, 30)
			.GrpAxe2.Location = New System.Drawing.Point(175, intAufloesungHoch - 320)
			' GrpAxe2 covers y 760 to 810, just above grpanzeige at 1080 - 260 = 820.
			.GrpAxe2.Size = New System.Drawing.Size(940, 50)

			'GROUP
			.grpanzeige.Location = New System.Drawing.Point(480, intAufloesungHoch - 260)

			'DATA GRID
			.dgResultPartTable.Location = New System.Drawing.Point(0, 0)
			' Both result tables fill the whole passed screen size from the origin of their
			' container.
			.dgResultPartTable.Size = New System.Drawing.Size(intaufloesungBreit, intAufloesungHoch)

			.dgResultAllTable.Location = New System.Drawing.Point(0, 0)
			.dgResultAllTable.Size = New System.Drawing.Size(intaufloesungBreit, intAufloesungHoch)

			'GROUP
			.grpinsertInverter.Location = New System.Drawing.Point(532, 6)
			' grpInsertModul spans x 1 to 526 and grpinsertInverter 532 to 1168, leaving 6 px
			' between the two insert groups.
			.grpinsertInverter.Size = New System.Drawing.Size(636, 555)

			'GROUP
			.grpInsertModul.Location = New System.Drawing.Point(1, 6)
			.grpInsertModul.Size = New System.Drawing.Size(525, 555)

			'LABEL
			.Label1.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			' Each Font assignment creates a new Arial 11 bold font object for that control.
			.Label1.Location = New System.Drawing.Point(7, 413)
			.Label1.Size = New System.Drawing.Size(80, 20)


			.Label2.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Label2.Location = New System.Drawing.Point(12, 413)
			.Label2.Size = New System.Drawing.Size(80, 20)

			'TEXTBOX
			.txtModulManufacturer.Size = New System.Drawing.Size(120, 30)
			' In the module insert group, inputs sit at x 9 and are 120 wide, labels sit at x 135,
			' and rows advance 50 px, with each label 5 px below its input.
			.txtModulManufacturer.Location = New System.Drawing.Point(9, 40)

			'LABEL
			.Label71.Location = New System.Drawing.Point(138, 52)
			.Label71.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Label71.Location = New System.Drawing.Point(135, 45)

			.Label59.Size = New System.Drawing.Size(80, 20)
			.Label59.Location = New System.Drawing.Point(135, 95)
			.Label59.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)

			.txtModulName.Size = New System.Drawing.Size(120, 30)
			.txtModulName.Location = New System.Drawing.Point(9, 90)

			.Label65.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Label65.Location = New System.Drawing.Point(135, 145)
			.Label65.Size = New System.Drawing.Size(80, 20)

			.cbModulCellType.Size = New System.Drawing.Size(120, 32)
			.cbModulCellType.Location = New System.Drawing.Point(9, 140)

			.lblModuleff.Size = New System.Drawing.Size(80, 20)
			.lblModuleff.Location = New System.Drawing.Point(135, 195)
			.lblModuleff.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)

			.numinsertModuleff.Size = New System.Drawing.Size(120, 30)
			.numinsertModuleff.Location = New System.Drawing.Point(9, 190)


			.Label68.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Label68.Size = New System.Drawing.Size(80, 20)
			.Label68.Location = New System.Drawing.Point(135, 245)

			.numinsertModulnompower.Size = New System.Drawing.Size(120, 30)
			.numinsertModulnompower.Location = New System.Drawing.Point(9, 240)
			.Label70.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Label70.Size = New System.Drawing.Size(80, 20)
			.Label70.Location = New System.Drawing.Point(135, 295)

			.numinsertModulvmpp.Size = New System.Drawing.Size(120, 30)
			.numinsertModulvmpp.Location = New System.Drawing.Point(9, 290)

			.Label67.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Label67.Size = New System.Drawing.Size(80, 20)
			.Label67.Location = New System.Drawing.Point(135, 345)

			.numinsertModulimpp.Size = New System.Drawing.Size(120, 30)
			.numinsertModulimpp.Location = New System.Drawing.Point(9, 340)

			.Label61.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Label61.Size = New System.Drawing.Size(80, 20)
			' The second column puts labels at x 280 and narrower 70 px inputs at x 445, ending at
			' 515, inside the 525 px group.
			.Label61.Location = New System.Drawing.Point(280, 45)

			.numinsertModulisc.Size = New System.Drawing.Size(70, 30)
			.numinsertModulisc.Location = New System.Drawing.Point(445, 40)

			.Label64.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Label64.Size = New System.Drawing.Size(80, 20)
			.Label64.Location = New System.Drawing.Point(280, 95)

			.numinsertModulvoc.Size = New System.Drawing.Size(70, 30)
			.numinsertModulvoc.Location = New System.Drawing.Point(445, 90)

			.Label63.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Label63.Size = New System.Drawing.Size(80, 20)
			.Label63.Location = New System.Drawing.Point(280, 145)

			.numinsertModulcoevolt.Size = New System.Drawing.Size(70, 30)
			.numinsertModulcoevolt.Location = New System.Drawing.Point(445, 140)

			.Label69.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Label69.Size = New System.Drawing.Size(80, 20)
			.Label69.Location = New System.Drawing.Point(280, 195)

			.numinsertModulcoecurr.Size = New System.Drawing.Size(70, 30)
			.numinsertModulcoecurr.Location = New System.Drawing.Point(445, 190)

			.Label66.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Label66.Size = New System.Drawing.Size(80, 20)
			.Label66.Location = New System.Drawing.Point(280, 245)

			.numinsertModulleng.Size = New System.Drawing.Size(70, 30)
			.numinsertModulleng.Location = New System.Drawing.Point(445, 245)

			.Label62.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Label62.Size = New System.Drawing.Size(80, 20)
			.Label62.Location = New System.Drawing.Point(280, 295)

			.numinsertModulwidth.Size = New System.Drawing.Size(70, 30)
			.numinsertModulwidth.Location = New System.Drawing.Point(445, 295)

			.lblinvhersteller.Size = New System.Drawing.Size(80, 20)
			.lblinvhersteller.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			' The inverter group reuses the module group's first column, with inputs at x 9 and
			' labels at x 135 every 50 px.
			.lblinvhersteller.Location = New System.Drawing.Point(135, 45)


			.txtinvhersteller.Size = New System.Drawing.Size(120, 30)
			.txtinvhersteller.Location = New System.Drawing.Point(9, 40)

			.lblinvname.Size = New System.Drawing.Size(80, 20)
			.lblinvname.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.lblinvname.Location = New System.Drawing.Point(135, 95)

			.txtinvname.Size = New System.Drawing.Size(120, 30)
			.txtinvname.Location = New System.Drawing.Point(9, 90)

			.lblinvNomPower.Size = New System.Drawing.Size(80, 20)
			.lblinvNomPower.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.lblinvNomPower.Location = New System.Drawing.Point(135, 145)

			.numinvnomPower.Size = New System.Drawing.Size(120, 30)
			.numinvnomPower.Location = New System.Drawing.Point(9, 140)

			.lblinvmppTo.Size = New System.Drawing.Size(80, 20)
			.lblinvmppTo.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.lblinvmppTo.Location = New System.Drawing.Point(135, 195)

			.numInvMppto.Size = New System.Drawing.Size(120, 30)
			.numInvMppto.Location = New System.Drawing.Point(9, 190)

			.lblivMppFrom.Size = New System.Drawing.Size(80, 20)
			.lblivMppFrom.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.lblivMppFrom.Location = New System.Drawing.Point(135, 245)

			.numInvMppfrom.Size = New System.Drawing.Size(120, 30)
			.numInvMppfrom.Location = New System.Drawing.Point(9, 240)

			.lblinvInputVoltage.Size = New System.Drawing.Size(80, 20)
			.lblinvInputVoltage.Location = New System.Drawing.Point(135, 295)
			.lblinvInputVoltage.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)

			.numInvInputV.Size = New System.Drawing.Size(120, 30)
			.numInvInputV.Location = New System.Drawing.Point(9, 290)

			.lblinveff5.Size = New System.Drawing.Size(80, 20)
			.lblinveff5.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			' The efficiency fields form a third column, with labels at x 354 and 80 px inputs at
			' x 512 ending at 592, inside the 636 px group.
			.lblinveff5.Location = New System.Drawing.Point(354, 45)

			.txtInvEff5.Size = New System.Drawing.Size(80, 30)
			.txtInvEff5.Location = New System.Drawing.Point(512, 40)


			.lblinveff10.Size = New System.Drawing.Size(80, 20)
			.lblinveff10.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.lblinveff10.Location = New System.Drawing.Point(354, 95)

			.txtInvEff10.Size = New System.Drawing.Size(80, 30)
			.txtInvEff10.Location = New System.Drawing.Point(512, 90)

			.lblinveff20.Size = New System.Drawing.Size(80, 20)
			.lblinveff20.Location = New System.Drawing.Point(354, 145)
			.lblinveff20.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)

			.txtInvEff20.Size = New System.Drawing.Size(80, 30)
			.txtInvEff20.Location = New System.Drawing.Point(512, 140)

			.lblinveff30.Size = New System.Drawing.Size(80, 20)
			.lblinveff30.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.lblinveff30.Location = New System.Drawing.Point(354, 195)

			.txtInvEff30.Size = New System.Drawing.Size(80, 30)
			.txtInvEff30.Location = New System.Drawing.Point(512, 190)

			.lblinveff50.Size = New System.Drawing.Size(80, 20)
			.lblinveff50.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.lblinveff50.Location = New System.Drawing.Point(354, 245)

			.txtInvEff50.Size = New System.Drawing.Size(80, 30)
			.txtInvEff50.Location = New System.Drawing.Point(512, 240)

			.lblinveff100.Size = New System.Drawing.Size(80, 20)
			.lblinveff100.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.lblinveff100.Location = New System.Drawing.Point(354, 295)

			.txtInvEff100.Size = New System.Drawing.Size(80, 30)
			.txtInvEff100.Location = New System.Drawing.Point(512, 290)

			' Only sizes and fonts are set for these four buttons, so their positions stay
			' wherever they were placed before.
			.Button4.Size = New System.Drawing.Size(137, 72)
			.Button4.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.btnInsertInverter.Size = New System.Drawing.Size(173, 72)
			.btnInsertInverter.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.Button2.Size = New System.Drawing.Size(137, 72)
			.Button2.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)
			.btnInsertModul.Size = New System.Drawing.Size(173, 72)
			.btnInsertModul.Font = New System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold)

			'BUTTON DATEILADEN
			.btnvergleichDatei1.Location = New System.Drawing.Point(0, 8)
			.btnvergleichDatei1.Size = New System.Drawing.Size(120, 20)

			.chartVergleich1.Location = New System.Drawing.Point(150, 8)
			' For 1280 the chart is 1080 wide, running from x 150 to 1230, beside the 120 px
			' control column.
			.chartVergleich1.Size = New System.Drawing.Size(intaufloesungBreit - 200, 275)

			.btnvergleich1zurück.Location = New System.Drawing.Point(0, 221)
			.btnvergleich1zurück.Size = New System.Drawing.Size(120, 20)

			.btnvergleich1vor.Location = New System.Drawing.Point(0, 261)
			.btnvergleich1vor.Size = New System.Drawing.Size(120, 20)

			.cbvergleich1.Location = New System.Drawing.Point(0, 37)
			.cbvergleich1.Size = New System.Drawing.Size(120, 20)

			' The first comparison block stacks btnvergleichDatei1 at 8, cbvergleich1 at 37 and
			' gpvergleich1 at 67 in the left column.
			.gpvergleich1.Location = New System.Drawing.Point(0, 67)

			'BUTTON DATEILADEN
			.btnvergleichDatei2.Location = New System.Drawing.Point(0, 330)
			' The second comparison block repeats the first one's layout about 322 px lower: the
			' button at 330, the combo at 361 and the group at 391.
			.btnvergleichDatei2.Size = New System.Drawing.Size(120, 20)

			.cbvergleich2.Location = New System.Drawing.Point(0, 361)
			.cbvergleich2.Size = New System.Drawing.Size(120, 20)

			.chartVergleich2.Location = New System.Drawing.Point(150, 330)
			' Matches chartVergleich1 in width and height; it spans y 330 to 605, with its
			' navigation buttons at 546 and 574.
			.chartVergleich2.Size = New System.Drawing.Size(intaufloesungBreit - 200, 275)

			.btnvergleichzurück.Location = New System.Drawing.Point(0, 546)
			.btnvergleichzurück.Size = New System.Drawing.Size(120, 20)

			.btnvergleich2vor.Location = New System.Drawing.Point(0, 574)
			.btnvergleich2vor.Size = New System.Drawing.Size(120, 20)

			.gpvergleich2.Location = New System.Drawing.Point(0, 391)

		End With
  End Sub

End Class
