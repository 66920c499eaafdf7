' Sets the positions, sizes, colours, fonts and captions of the controls on the default
' frmPellaRix form for a 1920×1080 display, using the usable width and height passed in. The
' controls are set in headed blocks: project input, module search, inverter selection, calculation
' and report, export, preview, chart comparison and manual record entry. Most coordinates are
' fixed pixels. The rest are fractions of, or offsets from, the two parameters. A few Y values are
' chained from controls placed earlier in the same call, so the order of those assignments
' matters.
Imports System.Data.OleDb
Imports System.Math
Imports SysaVo.ChartFX

Partial Public Class BildschirmAnpassung
    Inherits PellaRix.frmPellaRix

    ''' <summary>
    ''' Lays out the controls of the default frmPellaRix instance (My.Forms.frmPellaRix) for a
    ''' 1920×1080 screen. The parameters are the usable width and height in pixels. Only some values
    ''' scale with them: the constants written as 1920 / 1920 * n or 1080 / 1080 * n are factors of
    ''' exactly 1, so with other sizes those controls keep their 1920×1080 pixel positions.
    ''' </summary>
    Public Sub auf1920x1080(ByVal intaufloesungBreit As Integer, ByVal intAufloesungHoch As Integer)
        ' Every dotted name in this block acts on the default form instance, not on Me. Names
        ' written without a leading dot, such as lblgelesen below, resolve to this object's own
        ' inherited controls.
        With My.Forms.frmPellaRix
            ' The light yellow 255,255,170 recurs on the four project buttons and on the six
            ' preview buttons, so a colour change has to be made in all of these places together.
            .tabEingabe.BackColor = Color.FromArgb(255, 255, 170)

            'Tabellenblatt-Register
            '-------------------------------------------
            .Register.Size = New Size(intaufloesungBreit, intAufloesungHoch - 160)
            ' The tab width is a Double that is narrowed to Integer when the Size is built. 1920 /
            ' 11 - 0.75 is about 173.8, which becomes 174, so eleven tabs take 1914 px of the 1920
            ' width.
            .Register.ItemSize = New Size(intaufloesungBreit / 11 - 0.75, 1920 / 1920 * 30)
            ' 60 + 5 = 65 puts the top of the tab control at the bottom edge of PictureBox1, which
            ' is set further down to be 65 px tall at Y 0.
            .Register.Location = New Point(0, CInt(1920 / 1920 * 60) + 5)

            'Fortschrittsbalken
            '--------------------------------------------
            .pbdateiladen.Location = New Point(CInt(1920 / 1920 * 50), intAufloesungHoch - 330)
            ' pbdateiladen and lblStatus_Anzeige share X 50 and width 1750, so both span X
            ' 50..1800. The bar's Y of height - 330 is 750 for a height of 1080.
            .pbdateiladen.Size = New Size(CInt(1920 / 1920 * 1750), 1920 / 1920 * 50)

            .lblStatus_Anzeige.Location = New Point(CInt(1920 / 1920 * 50), 1920 / 1920 * 20)
            .lblStatus_Anzeige.Size = New Size(1920 / 1920 * 1750, 1920 / 1920 * 50)

            ' Groupbox Spracheinst.
            '-------------------------------------------
            .grpsprache.Location = New Point(1920 - CInt(1920 / 1920 * 204), 0)

            ' Bildschirm Eingabe Photovoltaik-Anlage
            '------------------------------------------------------------------

            .btnproopen.Location = New Point(CInt(1920 / 1920 * 50), CInt(1080 / 1080 * 240))
            ' The four project buttons share X 50 and are 80 px apart in Y (80, 160, 240, 320).
            ' Each is 200 × 50, which leaves a 30 px gap between neighbours.
            .btnMesswerte_einlesen.Location = New Point(CInt(1920 / 1920 * 50), CInt(1080 / 1080 * 160))
            .btnMeltevo_auslesen.Location = New Point(CInt(1920 / 1920 * 50), CInt(1080 / 1080 * 80))
            .btnanlagenueberwachung.Location = New Point(CInt(1920 / 1920 * 50), CInt(1080 / 1080 * 320))
            .btnproopen.Size = New Size(1920 / 1920 * 200, 1080 / 1080 * 50)
            .btnproopen.BackColor = Color.FromArgb(255, 255, 170)
            .btnMesswerte_einlesen.Size = New Size(1920 / 1920 * 200, 1080 / 1080 * 50)
            .btnMesswerte_einlesen.BackColor = Color.FromArgb(255, 255, 170)
            .btnMeltevo_auslesen.Size = New Size(1920 / 1920 * 200, 1080 / 1080 * 50)
            .btnMeltevo_auslesen.BackColor = Color.FromArgb(255, 255, 170)
            .btnanlagenueberwachung.Size = New Size(1920 / 1920 * 200, 1080 / 1080 * 50)
            .btnanlagenueberwachung.BackColor = Color.FromArgb(255, 255, 170)

            ' Eingabedaten abgespeicherter Anlagen anzeigen (Datagrid)
            '------------------------------------------------------------------
            .dgprojDaten.Location = New Point(0, 0)
            ' Only dgvprojDaten2 is shown. The other grid is hidden but is still moved to the
            ' origin.
            .dgprojDaten.Visible = False
            .lblprjdaten.Location = New Point(0, 0)

            'Datagridview Eingabedaten abgespeicherter Anlagen
            '-------------------------------------------------
            .dgvprojDaten2.Location = New Point(0, 30)
            ' Width / 1.8 with 1920 gives 1066.67, which is narrowed to 1067. The height is fixed
            ' at 300.
            .dgvprojDaten2.Size = New Size(intaufloesungBreit / 1.8, 300)

            ' Hintergrund
            '--------------------------
            .PictureBox1.Location = New Point(0, 0)
            ' The header and footer picture boxes use a fixed width of 2000, so they cover any
            ' width up to that without reading the parameter.
            .PictureBox1.Size = New Size(2000, 65)
            ' Y = height - 95 is 985 for a height of 1080. With its 30 px height the footer strip
            ' spans 985..1015. The preview buttons, placed at height - 93 with a height of 20, lie
            ' inside it at 987..1007.
            .PictureBox2.Location = New Point(0, intAufloesungHoch - 95)
            .PictureBox2.Size = New Size(2000, 30)

            ' Statusbar Auflösung
            '------------------------
            .txtabgelesen.Size = New Size(intaufloesungBreit, 20)
            ' BringToFront moves the text box to the top of its container's z-order, so it is
            ' drawn over any overlapping siblings.
            .txtabgelesen.BringToFront()

            ' Navigationssbutton
            '----------------------------
            .btnnexteingabe.Location = New Point(1920 / 1920 * 1660, intAufloesungHoch - 270)
            .btnnexteingabe.Size = New Size(1920 / 1920 * 140, 1080 / 1080 * 40)

            ' Modulsuche
            '---------------------------

            .lblueberModuldatenbank.Location = New Point(1920 / 1920 * 10, 0)
            .gbmodulsuche.Location = New Point(1920 / 1920 * 10, 1920 / 1920 * 30)
            ' The group's width is taken from the height parameter and its height from the width
            ' parameter. That gives 1080 * 0.3 = 324 wide and 1920 * 0.15 = 288 tall.
            .gbmodulsuche.Size = New Size(CInt(intAufloesungHoch * 0.3), CInt(intaufloesungBreit * 0.15))
            ' Y = width * 0.15 + 30 equals the bottom of gbmodulsuche (30 + 288 = 318), so this
            ' group sits directly below it. Its height is width * 0.1 = 192, so it ends at 510.
            .GrpQualitaet.Location = New Point(1920 / 1920 * 10, CInt(intaufloesungBreit * 0.15 + 30))
            .GrpQualitaet.Size = New Size(CInt(intAufloesungHoch * 0.3), CInt(intaufloesungBreit * 0.1))
            ' With a width of 1920 this Y is 480 + 192 + 30 = 702.
            .btnModulClear.Location = New Point(1920 / 1920 * 10, CInt(intaufloesungBreit * 0.25 + intaufloesungBreit * 0.1 + 30))
            .Label25.Location = New Point(CInt(intaufloesungBreit * 0.25), 0)
            ' With a height of 1080 the label sits at Y 600, which is 30 px below the bottom edge
            ' of the module grid at 570.
            .Label24.Location = New Point(CInt(intaufloesungBreit * 0.25), CInt(intAufloesungHoch * 0.5 + 60))

            ' Datenbank Modultypen
            '----------------------------
            .dgvdb.Location = New Point((CInt(intaufloesungBreit * 0.25)), 30)
            .dgvdb.Size = New Size(CInt(intaufloesungBreit - (intaufloesungBreit * 0.3)), CInt(intAufloesungHoch * 0.5))
            ' Fill makes the columns share the grid's whole width instead of sizing to their
            ' content. AllCells lets each row's height grow to fit its cell contents.
            .dgvdb.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvdb.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvdb.BackgroundColor = Color.White

            ' Auswahl
            '--------------
            .dgvauswahl.Location = New Drawing.Point(CInt(intaufloesungBreit * 0.25), CInt(intAufloesungHoch * 0.5 + 80))
            .dgvauswahl.Size = New Size(CInt(intaufloesungBreit - (intaufloesungBreit * 0.3)), 60)
            .dgvauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvauswahl.BackgroundColor = Color.White

            ' Fortschrittsbalken
            '---------------------------
            .pbmodul.Location = New Point(CInt(intaufloesungBreit * 0.25), CInt(intAufloesungHoch * 0.5 + 160))
            .pbmodul.Size = New Size(CInt(intaufloesungBreit - (intaufloesungBreit * 0.3)), 40)

            ' Navigationsbutton
            '--------------------------
            .btnnextmodul.Location = New Point(1920 / 1920 * 1660, intAufloesungHoch - 270)
            ' These navigation captions are literal text, while the preview button captions
            ' further down are read through res.Read_ResX.
            .btnnextmodul.Text = "zur Inverterauswahl"
            .btnnextmodul.Size = New Size(1920 / 1920 * 140, 1080 / 1080 * 40)
            .btnpremodul.Location = New Point(1920 / 1920 * 10, intAufloesungHoch - 270)
            .btnpremodul.Text = "zur Eingabe"
            .btnpremodul.Size = New Size(1920 / 1920 * 140, 1080 / 1080 * 40)
            ' The inverter grid is 100 px shorter than the module grid, spanning Y 30..470 at a
            ' height of 1080. That leaves room for Label26 at 500, dgvinverterauswahl at 520..580
            ' and dgvInvModul at 590..650.
            .dgvinverter.Location = New Point(CInt(intaufloesungBreit * 0.25), 30)
            .dgvinverter.Size = New Size(CInt(intaufloesungBreit - (intaufloesungBreit * 0.3)), CInt(intAufloesungHoch * 0.5 - 100))
            .dgvinverter.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvinverter.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvinverter.BackgroundColor = Color.White

            ' Angeklicktes
            '---------------------------
            .dgvinverterauswahl.Location = New Drawing.Point(CInt(intaufloesungBreit * 0.25), CInt(intAufloesungHoch * 0.5 - 20))
            .dgvinverterauswahl.Size = New Size(CInt(intaufloesungBreit - (intaufloesungBreit * 0.3)), 60)
            .dgvinverterauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            ' vom Modul abhängige Parmaeter
            '-------------------------------
            .dgvInvModul.Location = New Point(CInt(intaufloesungBreit * 0.25), CInt(intAufloesungHoch * 0.5 + 50))
            .dgvInvModul.Size = New Size(CInt(intaufloesungBreit - (intaufloesungBreit * 0.3)), 60)
            .dgvInvModul.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvinverterauswahl.BackgroundColor = Color.White

            ' Fortschrittsbalken
            '---------------------------
            .pbinverter.Location = New Point(CInt(intaufloesungBreit * 0.25), CInt(intAufloesungHoch * 0.5 + 160))
            .pbinverter.Size = New Size(CInt(intaufloesungBreit - (intaufloesungBreit * 0.3)), 40)

            ' Inverter Suche
            '------------------------------
            .btninvClear.Location = New Point(0, CInt(intaufloesungBreit * 0.25 + intaufloesungBreit * 0.1 + 30))

            ' Navigationsbuttons Inverterauswahl
            '------------------------------------------
            .btnnextinverter.Location = New Point(1920 / 1920 * 1660, intAufloesungHoch - 270)
            .btnnextinverter.Size = New Size(1920 / 1920 * 140, 1080 / 1080 * 40)
            .btnnextinverter.Text = "zur Berechnung"
            ' The back button takes the Y and size of the forward buttons but sits at X 0, so back
            ' and forward pair up at opposite ends of the same row.
            .btnpreinverter.Location = New Point(0, intAufloesungHoch - 270)
            .btnpreinverter.Size = New Size(1920 / 1920 * 140, 1080 / 1080 * 40)
            .btnpreinverter.Text = "zur Modulauswahl"

            ' Berechnungen
            '------------------
            .grpInvknown.Location = New Point(0, 30)
            ' As with the module search groups, the width comes from the height parameter and the
            ' height from the width, giving 378 × 288 for 1920×1080. The second group starts at
            ' 288 + 60 = 348.
            .grpInvknown.Size = New Size(CInt(intAufloesungHoch * 0.35), CInt(intaufloesungBreit * 0.15))
            .grpInverterunknown.Location = New Point(0, CInt(intaufloesungBreit * 0.15 + 60))
            .grpInverterunknown.Size = New Size(CInt(intAufloesungHoch * 0.35), CInt(intaufloesungBreit * 0.1))

            ' Label4 sits at the origin, Label28 at X 480 above the inverter grid, and Label26 at
            ' Y 500 between the inverter grid and dgvinverterauswahl.
            .Label4.Location = New Point(0, 0)
            .Label28.Location = New Point(CInt(intaufloesungBreit * 0.25), 0)
            .Label26.Location = New Point(CInt(intaufloesungBreit * 0.25), CInt(intAufloesungHoch * 0.5 - 40))

            ' Bericht
            '-------------------------
            .btnBerechnung.Location = New Point(0, CInt(1080 / 1080 * 430))
            ' This button alone gets a 16 pt font. The other fonts set in this method are Arial 9
            ' or 11 bold.
            .btnBerechnung.Font = New Font("Arial", 16, FontStyle.Bold)
            .btnBerechnung.Size = New Size(CInt(1920 / 1920 * 500), CInt(1080 / 1080 * 100))

            .Fortschrittsleiste.Location = New Point(0, CInt(1080 / 1080 * 560))
            .Fortschrittsleiste.Size = New Size(CInt(1920 / 1920 * 500), CInt(1080 / 1080 * 50))

            .grpVerluste.Location = New Point(0, CInt(1920 / 1920 * 30))
            .grpVerluste.Size = New Size(CInt(1920 / 1920 * 500), CInt(1080 / 1080 * 190))

            .grpAufstellung.Location = New Point(0, CInt(1080 / 1080 * 230))
            .grpAufstellung.Size = New Size(CInt(1920 / 1920 * 500), CInt(1080 / 1080 * 190))


            .Label5.Location = New Point(0, 0)
            .Label5.Size = New Size(CInt(1920 / 1920 * 125), CInt(1080 / 1080 * 25))
            ' btnprecalc matches the other back buttons: X 0, Y height - 270, size 140 × 40.
            .btnprecalc.Location = New Point(0, intAufloesungHoch - 270)
            .btnprecalc.Size = New Size(1920 / 1920 * 140, 1080 / 1080 * 40)

            .Label6.Location = New Point(0, 0)


            .dgSmaltable2.Location = New Point(0, CInt(1080 / 1080 * 30))
            ' The height is 80 % of the height parameter (864 for 1080), while the width stays a
            ' fixed 1080 px.
            .dgSmaltable2.Size = New Size(CInt(1920 / 1920 * 1080), CInt(intAufloesungHoch * 0.8))

            ' Export Datei
            .grpexportfile.Location = New Point(CInt(intaufloesungBreit * 0.5 + 135), CInt(1920 / 1920 * 30))
            .grpexportfile.Size = New Size(187, 160)

            ' The Y is read from the With target's grpexportfile. If that control stands at Y 30,
            ' the bar lands at 210. The labels below chain their Y values from it in the same way.
            .Wertefortschritt.Location = New Point(CInt(intaufloesungBreit * 0.5 + 135), .grpexportfile.Location.Y + 180)
            .Wertefortschritt.Size = New Size(187, 10)
            ' The bar is hidden after it is placed, but its Location.Y still feeds the Y values of
            ' the labels that follow.
            .Wertefortschritt.Visible = False

            .Label7.Visible = True
            ' With the bar at 210, Label7 lands at Y 230. Its text of spaces and its IndianRed
            ' background make a 60 × 20 coloured box.
            .Label7.Location = New Point(CInt(intaufloesungBreit * 0.5 + 135), .Wertefortschritt.Location.Y + 20)
            .Label7.Size = New Size(CInt(1920 / 1920 * 60), CInt(1080 / 1080 * 20))
            .Label7.Text = "             "
            .Label7.BackColor = Color.IndianRed

            .lblgele.Size = New Size(60, 15)
            .lblgele.BackColor = Color.Transparent
            ' X 1155 is 60 px right of Label7's X 1095, which is exactly Label7's width. Y is 3 px
            ' lower than Label7's, so lblgele sits beside that box.
            .lblgele.Location = New Point(CInt(intaufloesungBreit * 0.5 + 195), .Wertefortschritt.Location.Y + 23)
            .lblberechnet.Text = "             "
            .lblberechnet.BackColor = Color.LightGreen
            .lblberech.Size = New Size(60, 15)
            .lblberech.BackColor = Color.Transparent
            ' These Y values are fixed offsets from the undotted lblgelesen, not from the bar. If
            ' that label stands at Y 0, lblberech lands at 103 and lblberechnet at 100.
            .lblberech.Location = New Point(CInt(intaufloesungBreit * 0.5 + 195), lblgelesen.Location.Y + 103)
            .lblberechnet.Location = New Point(CInt(intaufloesungBreit * 0.5 + 135), lblgelesen.Location.Y + 100)
            .lblberechnet.Size = New Size(60, 15)

            ' The dotted name colours the With target's lblgelesen, not the undotted one whose Y
            ' the offsets around here read.
            .lblgelesen.BackColor = Color.LightSteelBlue

            ' This reads the lblberechnet Y assigned a few lines earlier, so that assignment must
            ' stay before this one. With lblgelesen at 0, the group lands at 100 + 120 = 220.
            .grpanzeigeds.Location = New Point(CInt(intaufloesungBreit * 0.5 + 135), .lblberechnet.Location.Y + 120)
            .grpanzeigeds.Size = New Size(CInt(1920 / 1920 * 220), CInt(1080 / 1080 * 185))
            ' The low, ok and high rows are 40 px apart (offsets 403, 443, 483). Each text label
            ' is at X 1095 and its description 85 px to the right at X 1180.
            .lbllowbesch.Location = New Point(CInt(intaufloesungBreit * 0.5 + 220), lblgelesen.Location.Y + 403)
            .lblLowtext.Location = New Point(CInt(intaufloesungBreit * 0.5 + 135), lblgelesen.Location.Y + 403)
            .lblokbesch.Location = New Point(CInt(intaufloesungBreit * 0.5 + 220), lblgelesen.Location.Y + 443)
            .Lbloktext.Location = New Point(CInt(intaufloesungBreit * 0.5 + 135), lblgelesen.Location.Y + 443)
            .lblhighbesch.Location = New Point(CInt(intaufloesungBreit * 0.5 + 220), lblgelesen.Location.Y + 483)
            .lblHightext.Location = New Point(CInt(intaufloesungBreit * 0.5 + 135), lblgelesen.Location.Y + 483)


            ' Vorschaufenster
            '---------------------

            ' Auflösungsunabhängige Einstellungen der Vorschau
            '-----------------------------------------------------------------
            .btnFrwd.Text = res.Read_ResX(language, 534)
            .btnRwd.Text = res.Read_ResX(language, 444)
            .btnFfwd.Text = res.Read_ResX(language, 533)
            .btnFwd.Text = res.Read_ResX(language, 443)
            .btnfwd2.Text = res.Read_ResX(language, 443)
            .btnrwd2.Text = res.Read_ResX(language, 444)
            .btnRwd.Visible = True

            ' Vorschau vorwärts Button 
            .btnFwd.Location = New Point(1920 / 1920 * 1750, intAufloesungHoch - 93)
            .btnFwd.Size = New Size(1920 / 1920 * 160, 1080 / 1080 * 20)
            .btnFwd.BackColor = Color.FromArgb(255, 255, 170)
            .btnFwd.Font = New Font("Arial", 9, FontStyle.Bold)

            ' Vorschau zurück Button 
            .btnRwd.Location = New Point(1920 / 1920 * 0, intAufloesungHoch - 93)
            .btnRwd.Size = New Size(1920 / 1920 * 160, 1080 / 1080 * 20)
            .btnRwd.BackColor = Color.FromArgb(255, 255, 170)
            .btnRwd.Font = New Font("Arial", 9, FontStyle.Bold)

            ' Dezimalschnittstelleen Button
            .btnFrwd.Location = New Point(1920 / 1920 * 300, intAufloesungHoch - 93)
            .btnFrwd.Size = New Size(1920 / 1920 * 160, 1080 / 1080 * 20)
            .btnFrwd.BackColor = Color.FromArgb(255, 255, 170)
            .btnFrwd.Font = New Font("Arial", 9, FontStyle.Bold)

            .btnFfwd.Location = New Point(1920 / 1920 * 1400, intAufloesungHoch - 93)
            .btnFfwd.Size = New Size(1920 / 1920 * 160, 1080 / 1080 * 20)
            .btnFfwd.BackColor = Color.FromArgb(255, 255, 170)
            .btnFfwd.Font = New Font("Arial", 9, FontStyle.Bold)

            ' Vorschau vorwärts Button Exportfile
            .btnfwd2.Location = New Point(1920 / 1920 * 1750, intAufloesungHoch - 93)
            .btnfwd2.Size = New Size(1920 / 1920 * 160, 1080 / 1080 * 20)
            .btnfwd2.BackColor = Color.FromArgb(255, 255, 170)
            .btnfwd2.Font = New Font("Arial", 9, FontStyle.Bold)

            ' Vorschau zurück Button Exportfile
            .btnrwd2.Location = New Point(1920 / 1920 * 0, intAufloesungHoch - 93)
            .btnrwd2.Size = New Size(1920 / 1920 * 160, 1080 / 1080 * 20)
            .btnrwd2.BackColor = Color.FromArgb(255, 255, 170)
            .btnrwd2.Font = New Font("Arial", 9, FontStyle.Bold)

            ' Chart Ververgleich
            '------------------------------
            .ChartImpp.Size = New Size(intaufloesungBreit - 100, intAufloesungHoch - 330)
            .ChartImpp.Location = New Point(CInt(50), 30)

            ' Width / 5 is 384 for a width of 1920. The group is a fixed 950 × 50 and ends at Y
            ' 830, where grpanzeige begins at height - 250.
            .GrpAxe2.Location = New Point(CInt((intaufloesungBreit / 5)), intAufloesungHoch - 300)
            .GrpAxe2.Size = New Size(950, 50)

            .grpanzeige.Location = New Point(675, CInt(intAufloesungHoch - 250))

            'Ergebnisdgrid
            '--------------------------

            .dgResultPartTable.Location = New Point(0, 0)
            ' Both result grids cover the full usable area from the origin, so they occupy the
            ' same rectangle.
            .dgResultPartTable.Size = New Size(intaufloesungBreit, intAufloesungHoch)

            .dgResultAllTable.Location = New Point(0, 0)
            .dgResultAllTable.Size = New Size(intaufloesungBreit, intAufloesungHoch)

            ' Manuelle Eingabe des Datensatzes
            '--------------------------------------------
            .grpinsertInverter.Location = New Point(1920 - 1388, 6)

            .grpinsertInverter.Size = New Size(636, 555)
            .grpInsertModul.Location = New Point(1, 6)
            .grpInsertModul.Size = New Size(525, 555)

            .Label1.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            ' Label1 and Label2 share Y 413 and differ only in X, at 7 and 12. Every 1080/1080 or
            ' 1920/1920 factor in this block is exactly 1.
            .Label1.Location = New Point(1080 / 1080 * 7, 1920 / 1920 * 413)
            .Label1.Size = New Size(80, 20)

            .Label2.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .Label2.Location = New Point(1080 / 1080 * 12, 1920 / 1920 * 413)
            .Label2.Size = New Size(80, 20)

            .txtModulManufacturer.Size = New Size(120, 30)
            .txtModulManufacturer.Location = New Point(1080 / 1080 * 9, 40)

            .Label71.Location = New Point(1080 / 1080 * 105 + 33, 1080 / 1080 * 45 + 7)
            .Label71.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            ' This second assignment replaces the one two lines up, leaving Label71 at (135, 45).
            ' That is the row of txtModulManufacturer at Y 40.
            .Label71.Location = New Point(1080 / 1080 * 105 + 30, 1080 / 1080 * 45)

            .Label59.Size = New Size(80, 20)
            ' The left label column sits at X 105 + 30 = 135, with rows at 45 + 50 * k (95, 145, …
            ' 345). Each matching input at X 9 sits 5 px higher (40, 90, … 340).
            .Label59.Location = New Point(1080 / 1080 * 105 + 30, 1080 / 1080 * 45 + 50)
            .Label59.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)

            .txtModulName.Size = New Size(120, 30)
            .txtModulName.Location = New Point(1080 / 1080 * 9, 1080 / 1080 * 90)

            .Label65.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .Label65.Location = New Point(1080 / 1080 * 105 + 30, 1080 / 1080 * 45 + 50 * 2)
            .Label65.Size = New Size(80, 20)

            .cbModulCellType.Size = New Size(120, 32)
            .cbModulCellType.Location = New Point(1080 / 1080 * 9, 1080 / 1080 * 140)

            .lblModuleff.Size = New Size(80, 20)
            ' The leading plus is a unary plus and leaves the value unchanged: 45 + 150 = 195.
            .lblModuleff.Location = New Point(1080 / 1080 * 105 + 30, +1080 / 1080 * 45 + 50 * 3)
            .lblModuleff.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)

            .numinsertModuleff.Size = New Size(120, 30)
            .numinsertModuleff.Location = New Point(1080 / 1080 * 9, 1080 / 1080 * 190)

            .Label68.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .Label68.Size = New Size(80, 20)
            .Label68.Location = New Point(1080 / 1080 * 105 + 30, +1080 / 1080 * 45 + 50 * 4)

            .numinsertModulnompower.Size = New Size(120, 30)
            .numinsertModulnompower.Location = New Point(1080 / 1080 * 9, 1080 / 1080 * 240)

            .Label70.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .Label70.Size = New Size(80, 20)
            .Label70.Location = New Point(1080 / 1080 * 105 + 30, +1080 / 1080 * 45 + 50 * 5)

            .numinsertModulvmpp.Size = New Size(120, 30)
            .numinsertModulvmpp.Location = New Point(1080 / 1080 * 9, 1080 / 1080 * 290)

            .Label67.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .Label67.Size = New Size(80, 20)
            .Label67.Location = New Point(1080 / 1080 * 105 + 30, +1080 / 1080 * 45 + 50 * 6)

            .numinsertModulimpp.Size = New Size(120, 30)
            .numinsertModulimpp.Location = New Point(1080 / 1080 * 9, 1080 / 1080 * 340)

            .Label61.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .Label61.Size = New Size(80, 20)
            ' The second column puts labels at X 280 and inputs at X 445. Each input sits 5 px
            ' above its label's row, at 40, 90, 140 and 190.
            .Label61.Location = New Point(1080 / 1080 * 105 + 175, 1080 / 1080 * 45)

            .numinsertModulisc.Size = New Size(70, 30)
            .numinsertModulisc.Location = New Point(1080 / 1080 * 105 + 340, 1080 / 1080 * 45 - 5)

            .Label64.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .Label64.Size = New Size(80, 20)
            .Label64.Location = New Point(1080 / 1080 * 105 + 175, 1080 / 1080 * 45 + 50)

            .numinsertModulvoc.Size = New Size(70, 30)
            .numinsertModulvoc.Location = New Point(1080 / 1080 * 105 + 340, 1080 / 1080 * 45 + 50 - 5)

            .Label63.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .Label63.Size = New Size(80, 20)
            .Label63.Location = New Point(1080 / 1080 * 105 + 175, +1080 / 1080 * 45 + 50 * 2)

            .numinsertModulcoevolt.Size = New Size(70, 30)
            .numinsertModulcoevolt.Location = New Point(1080 / 1080 * 105 + 340, 1080 / 1080 * 45 + 50 * 2 - 5)

            .Label69.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .Label69.Size = New Size(80, 20)
            .Label69.Location = New Point(1080 / 1080 * 105 + 175, +1080 / 1080 * 45 + 50 * 3)

            .numinsertModulcoecurr.Size = New Size(70, 30)
            .numinsertModulcoecurr.Location = New Point(1080 / 1080 * 105 + 340, 1080 / 1080 * 45 + 50 * 3 - 5)

            .Label66.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .Label66.Size = New Size(80, 20)
            .Label66.Location = New Point(1080 / 1080 * 105 + 175, +1080 / 1080 * 45 + 50 * 4)

            .numinsertModulleng.Size = New Size(70, 30)
            ' Unlike the four inputs above, this one and numinsertModulwidth take their label's Y
            ' without the - 5, so they sit at 245 and 295.
            .numinsertModulleng.Location = New Point(1080 / 1080 * 105 + 340, 1080 / 1080 * 45 + 50 * 4)

            .Label62.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .Label62.Size = New Size(80, 20)
            .Label62.Location = New Point(1080 / 1080 * 105 + 175, +1080 / 1080 * 45 + 50 * 5)

            .numinsertModulwidth.Size = New Size(70, 30)
            .numinsertModulwidth.Location = New Point(1080 / 1080 * 105 + 340, 1080 / 1080 * 45 + 50 * 5)

            ' Inverter

            .lblinvhersteller.Size = New Size(80, 20)
            .lblinvhersteller.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            ' The inverter labels reuse the module label column (X 135, rows 45..295), and their
            ' inputs sit at X 9, 5 px above each row.
            .lblinvhersteller.Location = New Point(1080 / 1080 * 105 + 30, 1080 / 1080 * 45)
            .txtinvhersteller.Size = New Size(120, 30)
            .txtinvhersteller.Location = New Point(1080 / 1080 * 9, +1080 / 1080 * 40)

            .lblinvname.Size = New Size(80, 20)
            .lblinvname.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .lblinvname.Location = New Point(1080 / 1080 * 105 + 30, 1080 / 1080 * 45 + 50 * 1)
            .txtinvname.Size = New Size(120, 30)
            .txtinvname.Location = New Point(1080 / 1080 * 9, 1080 / 1080 * 90)

            .lblinvNomPower.Size = New Size(80, 20)
            .lblinvNomPower.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .lblinvNomPower.Location = New Point(1080 / 1080 * 105 + 30, 1080 / 1080 * 45 + 50 * 2)
            .numinvnomPower.Size = New Size(120, 30)
            .numinvnomPower.Location = New Point(1080 / 1080 * 9, +1080 / 1080 * 45 + 50 * 2 - 5)

            .lblinvmppTo.Size = New Size(80, 20)
            .lblinvmppTo.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .lblinvmppTo.Location = New Point(1080 / 1080 * 105 + 30, 1080 / 1080 * 45 + 50 * 3)
            .numInvMppto.Size = New Size(120, 30)
            .numInvMppto.Location = New Point(1080 / 1080 * 9, 1080 / 1080 * 45 + 50 * 3 - 5)

            .lblivMppFrom.Size = New Size(80, 20)
            .lblivMppFrom.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .lblivMppFrom.Location = New Point(1080 / 1080 * 105 + 30, 1080 / 1080 * 45 + 50 * 4)
            .numInvMppfrom.Size = New Size(120, 30)
            .numInvMppfrom.Location = New Point(1080 / 1080 * 9, +1080 / 1080 * 45 + 50 * 4 - 5)

            .lblinvInputVoltage.Size = New Size(80, 20)
            .lblinvInputVoltage.Location = New Point(1080 / 1080 * 105 + 30, +1080 / 1080 * 45 + 50 * 5)
            .lblinvInputVoltage.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .numInvInputV.Size = New Size(120, 30)
            .numInvInputV.Location = New Point(1080 / 1080 * 9, +1080 / 1080 * 45 + 50 * 5 - 5)

            .lblinveff5.Size = New Size(80, 20)
            .lblinveff5.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            ' The efficiency rows use fixed X values: 354 for labels and 512 for text boxes.
            ' 1080/1080 * 45 - 5 and 1080/1080 * 40 both give 40, so each text box sits 5 px above
            ' its label.
            .lblinveff5.Location = New Point(354, 1080 / 1080 * 45)
            .txtInvEff5.Size = New Size(80, 30)
            .txtInvEff5.Location = New Point(512, 1080 / 1080 * 45 - 5)

            .lblinveff10.Size = New Size(80, 20)
            .lblinveff10.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .lblinveff10.Location = New Point(354, 1080 / 1080 * 45 + 50 * 1)
            .txtInvEff10.Size = New Size(80, 30)
            .txtInvEff10.Location = New Point(512, 1080 / 1080 * 40 + 50 * 1)

            .lblinveff20.Size = New Size(80, 20)
            .lblinveff20.Location = New Point(354, 1080 / 1080 * 45 + 50 * 2)
            .lblinveff20.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .txtInvEff20.Size = New Size(80, 30)
            .txtInvEff20.Location = New Point(512, 1080 / 1080 * 40 + 50 * 2)

            .lblinveff30.Size = New Size(80, 20)
            .lblinveff30.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .lblinveff30.Location = New Point(354, 1080 / 1080 * 45 + 50 * 3)
            .txtInvEff30.Size = New Size(80, 30)
            .txtInvEff30.Location = New Point(512, 1080 / 1080 * 40 + 50 * 3)

            .lblinveff50.Size = New Size(80, 20)
            .lblinveff50.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .lblinveff50.Location = New Point(354, 1080 / 1080 * 45 + 50 * 4)
            .txtInvEff50.Size = New Size(80, 30)
            .txtInvEff50.Location = New Point(512, 1080 / 1080 * 40 + 50 * 4)

            .lblinveff100.Size = New Size(80, 20)
            .lblinveff100.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .lblinveff100.Location = New Point(354, 1080 / 1080 * 45 + 50 * 5)
            .txtInvEff100.Size = New Size(80, 30)
            .txtInvEff100.Location = New Point(512, 1080 / 1080 * 40 + 50 * 5)

            ' Neu laden Button
            .Button4.Size = New Size(137, 72)
            .Button4.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .btnInsertInverter.Size = New Size(173, 72)
            .btnInsertInverter.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .Button2.Size = New Size(137, 72)
            .Button2.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)
            .btnInsertModul.Size = New Size(173, 72)
            .btnInsertModul.Font = New Drawing.Font("Arial", 11, FontStyle.Bold)

            ' Vergleich Chart
            '-----------------------------
            .btnvergleichDatei1.Location = New Point(0, 15)
            .btnvergleichDatei1.Size = New Size(130, 20)

            .chartVergleich1.Location = New Point(150, 20)
            .chartVergleich1.Size = New Size(intaufloesungBreit - 200, 390)

            .btnvergleich1zurück.Location = New Point(0, 160)
            .btnvergleich1zurück.Size = New Size(130, 20)
            .btnvergleich1vor.Location = New Point(0, 100)
            .btnvergleich1vor.Size = New Size(130, 20)
            ' The controls for the first chart run down the column at Y 15, 60, 100, 160 and
            ' 210..358. The second chart's set uses 420, 500, 530, 590 and 640..788.
            .cbvergleich1.Location = New Point(0, 60)
            .cbvergleich1.Size = New Size(130, 20)
            .gpvergleich1.Location = New Point(0, 210)
            .gpvergleich1.Size = New Size(130, 148)

            .btnvergleichDatei2.Location = New Point(0, 420)
            .btnvergleichDatei2.Size = New Size(130, 20)
            .cbvergleich2.Location = New Point(0, 500)
            .cbvergleich2.Size = New Size(130, 20)

            .chartVergleich2.Location = New Point(150, 430)
            .chartVergleich2.Size = New Size(intaufloesungBreit - 200, 390)

            .btnvergleichzurück.Location = New Point(0, 590)
            .btnvergleichzurück.Size = New Size(130, 20)
            .btnvergleich2vor.Location = New Point(0, 530)
            .btnvergleich2vor.Size = New Size(130, 20)
            .gpvergleich2.Location = New Point(0, 640)
            .gpvergleich2.Size = New Size(130, 148)


        End With

    End Sub

End Class
