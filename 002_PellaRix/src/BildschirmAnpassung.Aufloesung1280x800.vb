' Lays out the main form for a 1280 by 800 screen by giving the controls of each tab page fixed
' positions, sizes, fonts, colours and some captions. The one method writes everything through a
' With block on the form reached by its type name. It can only run once those controls exist, and
' its values replace whatever the designer set. Most coordinates are absolute pixels sized for a
' 1280 wide client. Only some widths and heights come from the two resolution arguments, and a few
' positions are read back from controls placed earlier in the method, so the order of assignments
' matters there.
Imports System.Windows.Forms
Imports System.Drawing
Partial Public Class BildschirmAnpassung
    Inherits frmPellaRix
    ''' <summary>
    ''' Takes the client width and height in pixels and only reads them; the height is passed ByRef
    ''' but is never assigned here. Expressions such as width / 11 or height * 0.5 yield Double and
    ''' are narrowed implicitly to the Integer fields of Size and Point, which rounds to the nearest
    ''' value with halves to even.
    ''' </summary>
    Public Sub auf1280x800(ByVal intaufloesungBreit As Integer, ByRef intAufloesungHoch As Integer)
        ' Every dotted member below belongs to the With target named by the form type. An
        ' unqualified name, as with lblgelesen further down, is instead resolved on the object
        ' this method runs on.
        With frmPellaRix


            ' The input tab gets the same RGB fill that three of its buttons receive further down,
            ' so they blend with the page.
            .tabEingabe.BackColor = Color.FromArgb(255, 255, 170)


            'definitiones des Registerkarte
            .Register.Font = New System.Drawing.Font("Arial", 8)
            ' The tab control spans the full width and stops 100 px short of the height: 1280 by
            ' 700, so starting at y 30 its bottom edge is at 730.
            .Register.Size = New System.Drawing.Size(intaufloesungBreit, intAufloesungHoch - 100)
            ' Tab header width for 1280 is 1280 / 11 - 1 = 115.36, which rounds to 115; eleven
            ' headers of 115 take 1265 px, which fits the width.
            .Register.ItemSize = New System.Drawing.Size(intaufloesungBreit / 11 - 1, 25)
            ' Placed at y 30, the tabs start just below the banner PictureBox1, which runs from
            ' -10 to 31.
            .Register.Location = New System.Drawing.Point(0, 30)


            ' Definitionen Eingabe
            ' Definitionen Eingabe
            .pbdateiladen.Location = New System.Drawing.Point(50, 420)
            ' With a fixed width of 1190 from x 50, the bar ends at x 1240 whatever width is
            ' passed; the status label below uses the same span.
            .pbdateiladen.Size = New System.Drawing.Size(1190, 50)
            .lblStatus_Anzeige.Location = New System.Drawing.Point(50, 20)
            .lblStatus_Anzeige.Size = New System.Drawing.Size(1190, 50)

            ' The four input buttons form one column at x 50. The y values 80, 160, 240 and 320
            ' with 50 px heights leave a 30 px gap between each pair; top to bottom they are
            ' Meltevo, Messwerte, proopen and anlagenueberwachung.
            .btnproopen.Location = New System.Drawing.Point(50, 240)
            .btnMesswerte_einlesen.Location = New System.Drawing.Point(50, 160)
            .btnMeltevo_auslesen.Location = New System.Drawing.Point(50, 80)
            .btnanlagenueberwachung.Location = New System.Drawing.Point(50, 320)

            .btnanlagenueberwachung.Size = New System.Drawing.Size(200, 50)
            .btnproopen.Size = New System.Drawing.Size(200, 50)
            ' Only three of the four buttons get the tab's fill colour; btnanlagenueberwachung
            ' keeps its own.
            .btnproopen.BackColor = Color.FromArgb(255, 255, 170)
            .btnMesswerte_einlesen.Size = New System.Drawing.Size(200, 50)
            .btnMesswerte_einlesen.BackColor = Color.FromArgb(255, 255, 170)
            .btnMeltevo_auslesen.Size = New System.Drawing.Size(200, 50)
            .btnMeltevo_auslesen.BackColor = Color.FromArgb(255, 255, 170)

            .dgprojDaten.Location = New System.Drawing.Point(0, 0)
            ' The first project grid is parked at the origin and hidden. The second grid sits 30
            ' px down, under lblprjdaten, and shows the data.
            .dgprojDaten.Visible = False
            .lblprjdaten.Location = New System.Drawing.Point(0, 0)
            .dgvprojDaten2.Location = New System.Drawing.Point(0, 30)
            ' The grid width is the screen width / 1.8: 1280 / 1.8 = 711.1, which becomes 711.
            .dgvprojDaten2.Size = New System.Drawing.Size(intaufloesungBreit / 1.8, 300)

            ' The language group is pinned 200 px in from the right edge, so at 1280 it starts at
            ' x 1080, and 2 px above the top.
            .grpsprache.Location = New System.Drawing.Point(intaufloesungBreit - 200, -2)

            ' Definitiones Eingabe Überschrift
            'Picturebox
            .PictureBox1.Location = New System.Drawing.Point(0, -10)
            ' The banner width is fixed at 1280, not taken from the argument. Starting at -10,
            ' only 31 px of its height show above the tabs.
            .PictureBox1.Size = New System.Drawing.Size(1280, 41)

            ' The footer strip sits at height - 70, which is 730 for 800, on the same row as the
            ' day navigation buttons.
            .PictureBox2.Location = New System.Drawing.Point(0, intAufloesungHoch - 70)
            ' This size is replaced two lines later, so the 2000 by 12 assignment is the one that
            ' stays.
            .PictureBox2.Size = New System.Drawing.Size(2000, 15)
            ' Only this text box follows the screen width; its height stays at 15.
            .txtabgelesen.Size = New System.Drawing.Size(intaufloesungBreit, 15)
            .PictureBox2.Size = New System.Drawing.Size(2000, 12)
            ' The button's right edge, 1100 + 140 = 1240, lines up with the right edge of
            ' pbdateiladen and lblStatus_Anzeige.
            .btnnexteingabe.Location = New System.Drawing.Point(1100, 480)
            .btnnexteingabe.Size = New System.Drawing.Size(140, 40)

            'Definitionen SUchfeld Modulauswahll
            .lblueberModuldatenbank.Location = New System.Drawing.Point(0, 0)
            ' The search group covers y 20 to 230, and the quality group starts 5 px below it and
            ' runs to 390, both 300 px wide.
            .gbmodulsuche.Location = New System.Drawing.Point(0, 20)
            .gbmodulsuche.Size = New System.Drawing.Size(300, 210)
            .GrpQualitaet.Location = New System.Drawing.Point(0, 235)
            .GrpQualitaet.Size = New System.Drawing.Size(300, 155)
            ' btnModulClear and btninvClear receive identical coordinates (160, 560).
            .btnModulClear.Location = New System.Drawing.Point(160, 560)
            ' The heading is set at a quarter of the width, x 320 for 1280; Label28 uses the same
            ' rule.
            .Label25.Location = New System.Drawing.Point(intaufloesungBreit * 0.25, 0)

            .Label24.Location = New System.Drawing.Point(338, 425)
            'muss durch intAufloesungHoch noch definiert werden
            .dgvdb.Location = New System.Drawing.Point(342, 20)
            ' Half the height gives 400 px for 800, so the grid runs from y 20 to 420. Label24 at
            ' 425 sits just below it and dgvauswahl follows at 450.
            .dgvdb.Size = New System.Drawing.Size(890, intAufloesungHoch * 0.5)
            .dgvdb.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvdb.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvdb.BackgroundColor = System.Drawing.Color.White
            ' A Size value is assigned to Location here, and it is converted to a Point with the
            ' same coordinates, (342, 450).
            .dgvauswahl.Location = New System.Drawing.Size(342, 450)
            .dgvauswahl.Size = New System.Drawing.Size(890, 65)
            .dgvauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvauswahl.BackgroundColor = System.Drawing.Color.White

            ' The module page stacks vertically: the selection grid from 450 to 515, this bar from
            ' 520 to 560, then the two navigation buttons from 570 to 610. All share the 890 px
            ' width from x 342, ending at 1232.
            .pbmodul.Location = New System.Drawing.Point(342, 520)
            .pbmodul.Size = New System.Drawing.Size(890, 40)
            .btnnextmodul.Location = New System.Drawing.Point(1100, 570)
            ' The captions set here replace the designer text. Each names the step the button
            ' leads to, next with the right-hand button and back with the left-hand one at x 750.
            .btnnextmodul.Text = "zur Inverterauswahl"
            .btnnextmodul.Size = New System.Drawing.Size(140, 40)
            .btnpremodul.Location = New System.Drawing.Point(750, 570)
            .btnpremodul.Text = "zur Eingabe"
            .btnpremodul.Size = New System.Drawing.Size(140, 40)
            '--------------------------------------------------
            ' Definitionen Suchfeld Inverterauswahl
            .dgvinverter.Location = New System.Drawing.Point(342, 20)
            ' Sixty pixels shorter than the module grid: 800 * 0.5 - 60 = 340, so it ends at y
            ' 360.
            .dgvinverter.Size = New System.Drawing.Size(890, intAufloesungHoch * 0.5 - 60)
            .dgvinverter.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvinverter.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .dgvinverter.BackgroundColor = System.Drawing.Color.White
            ' Below the inverter list come the chosen-inverter grid from 400 to 465, dgvInvModul
            ' from 480 to 545 and the progress bar from 580 to 620, all 890 px wide from x 342.
            .dgvinverterauswahl.Location = New System.Drawing.Point(342, 400)
            .dgvinverterauswahl.Size = New System.Drawing.Size(890, 65)
            .dgvinverterauswahl.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ' As with dgvauswahl, the Size value given to Location becomes the Point (342, 480).
            .dgvInvModul.Location = New System.Drawing.Size(342, 480)
            .dgvInvModul.Size = New System.Drawing.Size(890, 65)
            .dgvInvModul.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .dgvinverterauswahl.BackgroundColor = System.Drawing.Color.White
            .pbinverter.Location = New System.Drawing.Point(342, 580)
            .pbinverter.Size = New System.Drawing.Size(890, 40)
            .btninvClear.Location = New System.Drawing.Point(160, 560)
            .btnnextinverter.Location = New System.Drawing.Point(1100, 570)
            .btnnextinverter.Size = New System.Drawing.Size(140, 40)
            .btnnextinverter.Text = "zur Berechnung"
            .btnpreinverter.Location = New System.Drawing.Point(750, 570)
            .btnpreinverter.Size = New System.Drawing.Size(140, 40)
            .btnpreinverter.Text = "zur Modulauswahl"

            ' Definitionen Berechnung 
            .grpInvknown.Location = New System.Drawing.Point(0, 30)
            ' The two inverter groups are stacked at x 0, the known-inverter group from 30 to 270
            ' and the unknown one from 280 to 425, 10 px apart.
            .grpInvknown.Size = New System.Drawing.Size(330, 240)
            .grpInverterunknown.Location = New System.Drawing.Point(0, 280)
            .grpInverterunknown.Size = New System.Drawing.Size(330, 145)
            .Label4.Location = New System.Drawing.Point(0, 0)


            ' Same quarter-width heading position as Label25, x 320 at 1280.
            .Label28.Location = New System.Drawing.Point(intaufloesungBreit * 0.25, 0)
            .Label26.Location = New System.Drawing.Point(338, 370)
            ' Each Font assignment in this method builds a new Font object, even where the same
            ' Arial settings repeat.
            .btnBerechnung.Font = New Font("Arial", 16, FontStyle.Bold)
            .btnBerechnung.TextAlign = Drawing.ContentAlignment.MiddleCenter
            .btnBerechnung.Location = New System.Drawing.Point(0, 380)
            .btnBerechnung.Size = New System.Drawing.Size(500, 100)
            .Fortschrittsleiste.Location = New System.Drawing.Point(0, 520)

            .Fortschrittsleiste.Size = New System.Drawing.Size(400, 30)
            '' Button für Ausgabe 
            .grpVerluste.Location = New System.Drawing.Point(0, 30)
            ' The loss and layout groups share a 500 px width and stack from 30 to 220 and 230 to
            ' 420, with a 10 px gap.
            .grpVerluste.Size = New System.Drawing.Size(500, 190)

            .grpAufstellung.Location = New System.Drawing.Point(0, 230)
            .grpAufstellung.Size = New System.Drawing.Size(500, 190)

            .Label5.Location = New System.Drawing.Point(0, 0)
            .Label5.Size = New System.Drawing.Size(125, 25)
            .btnprecalc.Location = New System.Drawing.Point(750, 500)
            .btnprecalc.Size = New System.Drawing.Size(140, 40)

            .Label6.Location = New System.Drawing.Point(0, 0)
            ' Only the position of this group is set; its size stays as the designer left it.
            .grpinvvalue.Location = New System.Drawing.Point(920, 30)

            .dgSmaltable2.Location = New System.Drawing.Point(0, 30)
            ' The size is half the width by 80 % of the height, 640 by 640 at 1280 by 800. The
            ' MaximumSize set next is 960 by 600, so the 640 height is above the 600 bound
            ' WinForms then applies to the control.
            .dgSmaltable2.Size = New System.Drawing.Size(intaufloesungBreit * 0.5, intAufloesungHoch * 0.8)
            .dgSmaltable2.MaximumSize = New System.Drawing.Size(intaufloesungBreit * 0.75, intAufloesungHoch * 0.75)
            ' The export group starts 30 px to the right of the half-width grid edge: 640 + 30 =
            ' 670.
            .grpexportfile.Location = New System.Drawing.Point(intaufloesungBreit * 0.5 + 30, 30)
            .grpexportfile.Size = New System.Drawing.Size(170, 150)
            ' The Y is read from grpexportfile of the With target. With the 1280 design width the
            ' progress bar starts at x 800 (640 + 160) and stays hidden until something else shows it.
            .Wertefortschritt.Location = New System.Drawing.Point(intaufloesungBreit * 0.5 + 160, .grpexportfile.Location.Y + 250)
            .Wertefortschritt.Size = New System.Drawing.Size(160, 10)
            .Wertefortschritt.Visible = False
            .Label7.Visible = True
            ' The Y is read from lblgelesen without a dot, so it comes from this object's own
            ' control, not the With target. Label7 goes 103 px below it at x 670.
            .Label7.Location = New System.Drawing.Point(intaufloesungBreit * 0.5 + 30, lblgelesen.Location.Y + 103)
            .Label7.Size = New System.Drawing.Size(60, 15)
            ' Label7 and lblberechnet are given blank text of spaces and a solid fill (IndianRed
            ' here, LightGreen below). Their companion labels lblgele and lblberech sit 70 px to
            ' the right at x 740.
            .Label7.Text = "             "
            .Label7.BackColor = Color.IndianRed

            .lblgele.Size = New System.Drawing.Size(60, 15)
            .lblgele.BackColor = Color.Transparent
            .lblgele.Location = New System.Drawing.Point(intaufloesungBreit * 0.5 + 100, lblgelesen.Location.Y + 103)

            ' grpanzeigeds further down reads this label's Y, so this assignment has to stay
            ' before it. If lblgelesen is at y 100, this label lands at 150, Label7 at 203 and
            ' grpanzeigeds at 253.
            .lblberechnet.Location = New System.Drawing.Point(intaufloesungBreit * 0.5 + 30, lblgelesen.Location.Y + 50)
            .lblberechnet.Size = New System.Drawing.Size(60, 15)
            .lblberechnet.Text = "             "
            .lblberech.Size = New System.Drawing.Size(60, 15)
            ' The companion label is offset 53 instead of 50, so it sits 3 px lower than the green
            ' fill beside it.
            .lblberech.Location = New System.Drawing.Point(intaufloesungBreit * 0.5 + 100, lblgelesen.Location.Y + 53)
            .lblberechnet.BackColor = Color.LightGreen
            ' This Y follows the position of the With target's lblberechnet. The group sits 103 px
            ' below the green swatch, in the same column at x 670.
            .grpanzeigeds.Location = New System.Drawing.Point(intaufloesungBreit * 0.5 + 30, .lblberechnet.Location.Y + 103)
            .grpanzeigeds.Size = New System.Drawing.Size(200, 165)

            ' Captions for the day paging buttons are set here. btnFwd and btnfwd2 get the same
            ' text.
            .btnFrwd.Text = "3 Tage zurück"
            .btnRwd.Text = "einen Tag zurück"
            .btnFfwd.Text = "3 Tage mehr"
            .btnFwd.Text = "einen Tag vor"
            .btnfwd2.Text = "einen Tag vor"

            ' All day navigation buttons share the row at height - 70, 15 px high. btnFwd and
            ' btnfwd2 get the same spot, as do btnRwd and btnrwd2.
            .btnFwd.Location = New System.Drawing.Point(1050, intAufloesungHoch - 70)
            .btnFwd.Size = New System.Drawing.Size(160, 15)
            .btnRwd.Location = New System.Drawing.Point(0, intAufloesungHoch - 70)
            .btnRwd.Size = New System.Drawing.Size(160, 15)
            .btnFrwd.Location = New System.Drawing.Point(200, intAufloesungHoch - 70)
            .btnFrwd.Size = New System.Drawing.Size(160, 15)
            ' Across the 730 row, from left, come the back-one-day buttons at 0, the
            ' back-three-days button at 200, the forward-three-days button at 850 and the
            ' forward-one-day buttons at 1050, each 160 wide.
            .btnFfwd.Location = New System.Drawing.Point(850, intAufloesungHoch - 70)
            .btnFfwd.Size = New System.Drawing.Size(160, 15)
            .btnfwd2.Location = New System.Drawing.Point(1050, intAufloesungHoch - 70)
            .btnfwd2.Size = New System.Drawing.Size(160, 15)
            .btnrwd2.Location = New System.Drawing.Point(0, intAufloesungHoch - 70)
            .btnrwd2.Size = New System.Drawing.Size(160, 15)
            ' The chart gets the width minus 100 and the height minus 270, 1180 by 530 for 1280 by
            ' 800. From y 30 it ends at 560, leaving room for GrpAxe2 at 570 and grpanzeige at
            ' 620.
            .ChartImpp.Size = New System.Drawing.Size(intaufloesungBreit - 100, intAufloesungHoch - 270)
            .ChartImpp.Location = New System.Drawing.Point(50, 30)
            ' The axis group is 940 px wide from x 175, so it ends at 1115 whatever width is
            ' passed.
            .GrpAxe2.Location = New System.Drawing.Point(175, intAufloesungHoch - 230)
            .GrpAxe2.Size = New System.Drawing.Size(940, 50)
            .grpanzeige.Location = New System.Drawing.Point(480, intAufloesungHoch - 180)
            .dgResultPartTable.Location = New System.Drawing.Point(0, 0)
            ' Both result tables fill the whole width and height passed in, starting at the
            ' origin.
            .dgResultPartTable.Size = New System.Drawing.Size(intaufloesungBreit, intAufloesungHoch)

            .dgResultAllTable.Location = New System.Drawing.Point(0, 0)
            .dgResultAllTable.Size = New System.Drawing.Size(intaufloesungBreit, intAufloesungHoch)


            ' Definition Editieung in Datenbank
            .grpinsertInverter.Location = New System.Drawing.Point(532, 6)
            ' The two insert groups sit side by side: the module group covers x 1 to 526 and the
            ' inverter group x 532 to 1168, both 555 tall.
            .grpinsertInverter.Size = New System.Drawing.Size(636, 555)

            .grpInsertModul.Location = New System.Drawing.Point(1, 6)
            .grpInsertModul.Size = New System.Drawing.Size(525, 555)

            .Label1.Font = New Font("Arial", 11, FontStyle.Bold)
            ' Label1 and Label2 are put on the same row, y 413, at nearly the same x, 7 and 12.
            .Label1.Location = New System.Drawing.Point(7, 413)
            .Label1.Size = New System.Drawing.Size(80, 20)
            .Label2.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label2.Location = New System.Drawing.Point(12, 413)
            .Label2.Size = New System.Drawing.Size(80, 20)

            ' The module form uses a grid: inputs at x 9, 120 wide; labels at x 135; rows 50 px
            ' apart starting at y 40, with each label 5 px below its input.
            .txtModulManufacturer.Size = New System.Drawing.Size(120, 30)
            .txtModulManufacturer.Location = New System.Drawing.Point(9, 40)
            ' Label71 is positioned twice; the later (135, 45) is the one that stays.
            .Label71.Location = New System.Drawing.Point(138, 52)
            .Label71.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label71.Location = New System.Drawing.Point(135, 45)
            .Label59.Size = New System.Drawing.Size(80, 20)
            .Label59.Location = New System.Drawing.Point(135, 95)
            .Label59.Font = New Font("Arial", 11, FontStyle.Bold)
            .txtModulName.Size = New System.Drawing.Size(120, 30)
            .txtModulName.Location = New System.Drawing.Point(9, 90)
            .Label65.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label65.Location = New System.Drawing.Point(135, 145)
            .Label65.Size = New System.Drawing.Size(80, 20)
            .cbModulCellType.Size = New System.Drawing.Size(120, 32)
            .cbModulCellType.Location = New System.Drawing.Point(9, 140)
            .lblModuleff.Size = New System.Drawing.Size(80, 20)
            .lblModuleff.Location = New System.Drawing.Point(135, 195)
            .lblModuleff.Font = New Font("Arial", 11, FontStyle.Bold)
            .numinsertModuleff.Size = New System.Drawing.Size(120, 30)
            .numinsertModuleff.Location = New System.Drawing.Point(9, 190)
            .Label68.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label68.Size = New System.Drawing.Size(80, 20)
            .Label68.Location = New System.Drawing.Point(135, 245)
            .numinsertModulnompower.Size = New System.Drawing.Size(120, 30)
            .numinsertModulnompower.Location = New System.Drawing.Point(9, 240)
            .Label70.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label70.Size = New System.Drawing.Size(80, 20)
            .Label70.Location = New System.Drawing.Point(135, 295)
            .numinsertModulvmpp.Size = New System.Drawing.Size(120, 30)
            .numinsertModulvmpp.Location = New System.Drawing.Point(9, 290)
            .Label67.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label67.Size = New System.Drawing.Size(80, 20)
            .Label67.Location = New System.Drawing.Point(135, 345)
            .numinsertModulimpp.Size = New System.Drawing.Size(120, 30)
            .numinsertModulimpp.Location = New System.Drawing.Point(9, 340)


            ' The second module column puts labels at x 280 and narrower 70 px inputs at x 445.
            ' That ends at 515, inside the 525 px group.
            .Label61.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label61.Size = New System.Drawing.Size(80, 20)
            .Label61.Location = New System.Drawing.Point(280, 45)
            .numinsertModulisc.Size = New System.Drawing.Size(70, 30)
            .numinsertModulisc.Location = New System.Drawing.Point(445, 40)

            .Label64.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label64.Size = New System.Drawing.Size(80, 20)
            .Label64.Location = New System.Drawing.Point(280, 95)
            .numinsertModulvoc.Size = New System.Drawing.Size(70, 30)
            .numinsertModulvoc.Location = New System.Drawing.Point(445, 90)
            .Label63.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label63.Size = New System.Drawing.Size(80, 20)
            .Label63.Location = New System.Drawing.Point(280, 145)
            .numinsertModulcoevolt.Size = New System.Drawing.Size(70, 30)
            .numinsertModulcoevolt.Location = New System.Drawing.Point(445, 140)
            .Label69.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label69.Size = New System.Drawing.Size(80, 20)
            .Label69.Location = New System.Drawing.Point(280, 195)
            .numinsertModulcoecurr.Size = New System.Drawing.Size(70, 30)
            .numinsertModulcoecurr.Location = New System.Drawing.Point(445, 190)
            .Label66.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label66.Size = New System.Drawing.Size(80, 20)
            .Label66.Location = New System.Drawing.Point(280, 245)
            .numinsertModulleng.Size = New System.Drawing.Size(70, 30)
            .numinsertModulleng.Location = New System.Drawing.Point(445, 245)
            .Label62.Font = New Font("Arial", 11, FontStyle.Bold)
            .Label62.Size = New System.Drawing.Size(80, 20)
            .Label62.Location = New System.Drawing.Point(280, 295)
            .numinsertModulwidth.Size = New System.Drawing.Size(70, 30)
            .numinsertModulwidth.Location = New System.Drawing.Point(445, 295)

            ' The inverter group repeats the module form's left column: inputs at x 9, labels at x
            ' 135, rows from y 40 in steps of 50.
            .lblinvhersteller.Size = New System.Drawing.Size(80, 20)
            .lblinvhersteller.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinvhersteller.Location = New System.Drawing.Point(135, 45)
            .txtinvhersteller.Size = New System.Drawing.Size(120, 30)
            .txtinvhersteller.Location = New System.Drawing.Point(9, 40)
            .lblinvname.Size = New System.Drawing.Size(80, 20)
            .lblinvname.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinvname.Location = New System.Drawing.Point(135, 95)
            .txtinvname.Size = New System.Drawing.Size(120, 30)
            .txtinvname.Location = New System.Drawing.Point(9, 90)
            .lblinvNomPower.Size = New System.Drawing.Size(80, 20)
            .lblinvNomPower.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinvNomPower.Location = New System.Drawing.Point(135, 145)
            .numinvnomPower.Size = New System.Drawing.Size(120, 30)
            .numinvnomPower.Location = New System.Drawing.Point(9, 140)
            .lblinvmppTo.Size = New System.Drawing.Size(80, 20)
            .lblinvmppTo.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinvmppTo.Location = New System.Drawing.Point(135, 195)
            .numInvMppto.Size = New System.Drawing.Size(120, 30)
            .numInvMppto.Location = New System.Drawing.Point(9, 190)
            .lblivMppFrom.Size = New System.Drawing.Size(80, 20)
            .lblivMppFrom.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblivMppFrom.Location = New System.Drawing.Point(135, 245)
            .numInvMppfrom.Size = New System.Drawing.Size(120, 30)
            .numInvMppfrom.Location = New System.Drawing.Point(9, 240)
            .lblinvInputVoltage.Size = New System.Drawing.Size(80, 20)
            .lblinvInputVoltage.Location = New System.Drawing.Point(135, 295)
            .lblinvInputVoltage.Font = New Font("Arial", 11, FontStyle.Bold)
            .numInvInputV.Size = New System.Drawing.Size(120, 30)
            .numInvInputV.Location = New System.Drawing.Point(9, 290)
            ' The six efficiency fields form a third column with labels at x 354 and 80 px inputs
            ' at x 512. They end at 592, within the 636 px inverter group.
            .lblinveff5.Size = New System.Drawing.Size(80, 20)
            .lblinveff5.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinveff5.Location = New System.Drawing.Point(354, 45)
            .txtInvEff5.Size = New System.Drawing.Size(80, 30)
            .txtInvEff5.Location = New System.Drawing.Point(512, 40)
            .lblinveff10.Size = New System.Drawing.Size(80, 20)
            .lblinveff10.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinveff10.Location = New System.Drawing.Point(354, 95)
            .txtInvEff10.Size = New System.Drawing.Size(80, 30)
            .txtInvEff10.Location = New System.Drawing.Point(512, 90)
            .lblinveff20.Size = New System.Drawing.Size(80, 20)
            .lblinveff20.Location = New System.Drawing.Point(354, 145)
            .lblinveff20.Font = New Font("Arial", 11, FontStyle.Bold)
            .txtInvEff20.Size = New System.Drawing.Size(80, 30)
            .txtInvEff20.Location = New System.Drawing.Point(512, 140)
            .lblinveff30.Size = New System.Drawing.Size(80, 20)
            .lblinveff30.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinveff30.Location = New System.Drawing.Point(354, 195)
            .txtInvEff30.Size = New System.Drawing.Size(80, 30)
            .txtInvEff30.Location = New System.Drawing.Point(512, 190)
            .lblinveff50.Size = New System.Drawing.Size(80, 20)
            .lblinveff50.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinveff50.Location = New System.Drawing.Point(354, 245)
            .txtInvEff50.Size = New System.Drawing.Size(80, 30)
            .txtInvEff50.Location = New System.Drawing.Point(512, 240)
            .lblinveff100.Size = New System.Drawing.Size(80, 20)
            .lblinveff100.Font = New Font("Arial", 11, FontStyle.Bold)
            .lblinveff100.Location = New System.Drawing.Point(354, 295)
            .txtInvEff100.Size = New System.Drawing.Size(80, 30)
            .txtInvEff100.Location = New System.Drawing.Point(512, 290)
            ' These four buttons get only size and font. Their positions are not touched here.
            .Button4.Size = New System.Drawing.Size(137, 72)
            .Button4.Font = New Font("Arial", 11, FontStyle.Bold)
            .btnInsertInverter.Size = New System.Drawing.Size(173, 72)
            .btnInsertInverter.Font = New Font("Arial", 11, FontStyle.Bold)
            .Button2.Size = New System.Drawing.Size(137, 72)
            .Button2.Font = New Font("Arial", 11, FontStyle.Bold)
            .btnInsertModul.Size = New System.Drawing.Size(173, 72)
            .btnInsertModul.Font = New Font("Arial", 11, FontStyle.Bold)
            ' The comparison page has two blocks with the same shape: a 130 px control column at x
            ' 0 and a chart at x 150, width minus 200 (1080 at 1280, ending at 1230).
            .btnvergleichDatei1.Location = New System.Drawing.Point(0, 8)
            .btnvergleichDatei1.Size = New System.Drawing.Size(130, 20)
            .chartVergleich1.Location = New System.Drawing.Point(150, 10)
            ' Both charts are 275 tall: the first covers y 10 to 285 and the second 295 to 570.
            .chartVergleich1.Size = New System.Drawing.Size(intaufloesungBreit - 200, 275)
            .btnvergleich1zurück.Location = New System.Drawing.Point(0, 215)
            .btnvergleich1zurück.Size = New System.Drawing.Size(130, 20)
            .btnvergleich1vor.Location = New System.Drawing.Point(0, 245)
            .btnvergleich1vor.Size = New System.Drawing.Size(130, 20)

            .cbvergleich1.Location = New System.Drawing.Point(0, 32)
            .cbvergleich1.Size = New System.Drawing.Size(130, 20)
            .gpvergleich1.Location = New System.Drawing.Point(0, 62)


            ' The second block's file button starts at y 295, level with the top of the second
            ' chart. Its combo box and group follow at 325 and 355, mirroring 8, 32 and 62 in the
            ' first block.
            .btnvergleichDatei2.Location = New System.Drawing.Point(0, 295)
            .btnvergleichDatei2.Size = New System.Drawing.Size(130, 20)
            .cbvergleich2.Location = New System.Drawing.Point(0, 325)
            .cbvergleich2.Size = New System.Drawing.Size(130, 20)
            .chartVergleich2.Location = New System.Drawing.Point(150, 295)
            .chartVergleich2.Size = New System.Drawing.Size(intaufloesungBreit - 200, 275)
            ' The paging buttons of the second block sit at 510 and 538, near the bottom of the
            ' second chart.
            .btnvergleichzurück.Location = New System.Drawing.Point(0, 510)
            .btnvergleichzurück.Size = New System.Drawing.Size(130, 20)
            .btnvergleich2vor.Location = New System.Drawing.Point(0, 538)
            .btnvergleich2vor.Size = New System.Drawing.Size(130, 20)
            .gpvergleich2.Location = New System.Drawing.Point(0, 355)


        End With
    End Sub

End Class
