Imports System.Net.Mail
Imports Microsoft.Win32
Imports System.IO
Imports System.Drawing.Point
Imports System.Drawing.Drawing2D
Imports ChartFX.WinForms
Imports ChartFX.WinForms.Adornments
Imports System.Data.DataTable
Imports System.Data.DataColumn
Imports System.Data.DataRow
Imports System
Imports System.Windows.Forms
Imports System.Windows.Forms.Form
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.String
Imports System.Drawing.Printing
Imports ChartFX.WinForms.Serialization
Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Binds the chart straight to smaltable and updates the status label, with werterhöhen(5)
    ''' called three times around the binding; hides the file-loading indicator at the end.
    ''' </summary>
    Private Sub DatenQuelle()
        lblStatus_Anzeige.Text = "Diagramme werden erstellt! Bitte warten!"
        ' Refresh repaints the label right away, so the message shows while the UI thread is still
        ' busy building the chart.
        lblStatus_Anzeige.Refresh()

        werterhöhen(5)

        werterhöhen(5)

        ChartImpp.DataSource = smaltable
        ' Diagrammdaten festlegen

        werterhöhen(5)

        pbdateiladen.Visible = False

    End Sub

    ''' <summary>
    ''' Same as DatenQuelle, but binds the chart to smaltable.DefaultView, so any sort or row filter
    ''' set on that view decides which rows the chart shows. It does not call werterhöhen.
    ''' </summary>
    Private Sub DatenQuelle1()
        lblStatus_Anzeige.Text = "Diagramme werden erstellt! Bitte warten!"
        lblStatus_Anzeige.Refresh()


        ChartImpp.DataSource = smaltable.DefaultView
        ' Diagrammdaten festlegen

        pbdateiladen.Visible = False

    End Sub

    Private Sub datumseinstellung()
        '**************************************************************************************
        ' Das Datum in der Tabelle wird von pagecounter bestimmt
        ' Der Pagecounter wird auch in der prozedur blättern  bestimmt
        ' und den Buttons 10 bis 1
        '*******************************************************************************************
        Try

            ' The start date of the visible page comes from datum at index pageCounter. An index
            ' outside datum throws; the empty Catch then skips every label update and also
            ' buttonKickOn.
            Dim datumneu As Date = datum(pageCounter)
            Dim datumneu2 As Date
            ' A Date that was never assigned holds 1 January of year 1, which is earlier than the
            ' comparison literal. In that case the end date falls back to endedat; otherwise
            ' dateEnde is used.
            If dateEnde < #10/10/1010# Then
                datumneu2 = endedat
            Else
                datumneu2 = dateEnde

            End If



            ' Only the first checked view mode is applied, and each mode returns early. Only the
            ' whole-period mode, or no mode checked at all, reaches the shared caption code after
            ' the If block.
            If menAnzTag.Checked = True Then

                With ChartImpp
                    .AxisX.LabelsFormat.CustomFormat = "HH:mm"
                    .AxisX.Title.Text = vbLf + Format(datumneu, "short date")
                End With
                dgSmaltable2.CaptionText = Format(datumneu, "short date") + "  "
                buttonKickOn()
                Exit Sub
            ElseIf menAnzWoche.Checked = True Then

                With ChartImpp
                    .AxisX.LabelsFormat.CustomFormat = "dd.MM"
                    ' A week spans the start date plus six days, so both ends are included: a
                    ' start of 01.03 gives the range 01.03 - 07.03.
                    .AxisX.Title.Text = vbLf + Format(datumneu, "short date") + " - " + Format(datumneu.AddDays(6), "short date")
                End With
                dgSmaltable2.CaptionText = Format(datumneu, "short date") + " - " + Format((datumneu.AddDays(6)), "short date") + "  "
                buttonKickOn()
                Exit Sub
            ElseIf menAnzMonat.Checked = True Then

                With ChartImpp
                    .AxisX.LabelsFormat.CustomFormat = "dd.MM "
                    ' A month is shown as the start date plus 30 days, whatever the calendar
                    ' month's length: a start of 01.02 gives 03.03 in a non-leap year.
                    .AxisX.Title.Text = vbLf + Format(datumneu, "short date") + " - " + Format((datumneu.AddDays(30)), "short date")
                End With
                dgSmaltable2.CaptionText = Format(datumneu, "short date") + " - " + Format((datumneu.AddDays(30)), "short date") + "  "
                buttonKickOn()
                Exit Sub
            ElseIf menAnzgesZeit.Checked = True Then

                With ChartImpp

                    .AxisX.LabelsFormat.CustomFormat = " dd.MM "
                    .AxisX.Title.Text = vbLf & "  " & Format(datumneu, "short date") + " -   " + Format(datumneu2, "short date")

                End With

            End If
            ' Reached by the whole-period mode, and also when no mode is checked; in that second
            ' case the axis title is left as it was. The range ends at datumneu2 as chosen above.
            dgSmaltable2.CaptionText = "  " & Format(datumneu, "short date") + " -   " + Format(datumneu2, "short date") + "  "
            buttonKickOn()

        Catch ex As Exception


        End Try


    End Sub
    ''' <summary>
    ''' Fills the no-diagram label with two resource strings, 289 and 290, in the current language,
    ''' joined by a line feed.
    ''' </summary>
    Sub EmptyDiagram()
        lblNoDiagram.Text = res.Read_ResX(language, 289)
        lblNoDiagram.Text = lblNoDiagram.Text + vbLf + res.Read_ResX(language, 290)
    End Sub
    Private Sub menOptTempCels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOptTempCels.Click

        ' The two temperature menu items are kept mutually exclusive by hand, and the diagram is
        ' rebuilt so the new unit takes effect at once.
        menOptTempCels.Checked = True
        MenOptTempFahr.Checked = False
        erstelleDiagramm()
        Me.Update()
    End Sub

    Private Sub menOptTempFahr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenOptTempFahr.Click
        menOptTempCels.Checked = False
        MenOptTempFahr.Checked = True
        erstelleDiagramm()
        Me.Update()
    End Sub

    Private Sub btnMeltevo_auslesen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMeltevo_auslesen.Click
        ' Clears berechnetOK and disables the buttons before the SLMRead window opens, and sets
        ' the status text and the application folder in aktuellerpfad.
        berechnetOK = False
        buttonKickOff()
        lblStatus_Anzeige.Text = res.Read_ResX(language, 474)
        aktuellerpfad = Path.GetDirectoryName(Application.ExecutablePath)
        SLMRead.Show()

        ' Only screen widths of 1280 and 1920 get a fixed position. Any other width leaves the
        ' window where Show placed it; size and background colour are set for every width.
        If intaufloesungBreit = 1280 Then
            SLMRead.Location = New System.Drawing.Point(50, 80)
        ElseIf intaufloesungBreit = 1920 Then
            SLMRead.Location = New System.Drawing.Point(350, 218)
        End If
        SLMRead.Size = New Size(1200, 635)
        SLMRead.BackColor = Color.FromArgb(255, 250, 205)
    End Sub
    Public Sub reset()
        ' DataTable.Reset drops the rows and also the columns, so erstellesmaltable has to run
        ' afterwards to give the table its structure again.
        smaltable.Reset()
        erstellesmaltable()
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

        frminfo.Show()
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Draws the bitmap in bild at the top-left margin corner at its physical size, which comes
        ' from its resolution. The job is always one page. bild is disposed after drawing, so it
        ' must be assigned again before this can print another time.
        Dim g As Graphics = e.Graphics

        g.DrawImageUnscaled(bild, e.MarginBounds.X, e.MarginBounds.Y)

        e.HasMorePages = False
        bild.Dispose()
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        ' Ränder einstellen
        With PrintDocument2.DefaultPageSettings.Margins
            ' PrintDocument margins are in hundredths of an inch: 0.2 inch left and right, 0.59
            ' inch top and bottom.
            .Left = 20
            .Right = 20
            .Top = 59
            .Bottom = 59
        End With

        ' Momentane Schirmkopie (SW) erstellen
        System.Windows.Forms.SendKeys.Send("%({PRTSC})")
        ' Flush processes the queued Alt+PrintScreen keystroke before the clipboard is read, so
        ' the capture of the active window is already there when it is checked.
        System.Windows.Forms.SendKeys.Flush()

        ' Unter X11 legt Alt+Druck kein Bild in die Zwischenablage: dann die eigene Schirmkopie
        If Clipboard.GetDataObject Is Nothing OrElse Not Clipboard.GetDataObject.GetDataPresent("Bitmap") Then
            ' Also used when the clipboard is empty or holds no bitmap.
            bild = MakeScreenShot()
        Else
            bild = Clipboard.GetDataObject.GetData("Bitmap", True)
        End If

        ' At 180 dpi the image prints at its physical size: 1920 pixels give 1920 / 180 ≈ 10.7
        ' inches, which narrows a full-width capture toward a landscape page.
        bild.SetResolution(180, 180)

        PrintDocument2.DefaultPageSettings.Landscape = True


        ' The preview dialog shows PrintDocument2 with the margins and landscape setting made
        ' above; printing starts from inside the dialog.
        Dim dlgVorschau As New myPrintPreviewDialog
        With dlgVorschau
            .Document = PrintDocument2
            .ShowDialog()
        End With


    End Sub

    Private Sub MenuItem6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        frmdateinanhängen.Show()
    End Sub

    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        frmspeicherort.Show()
    End Sub

    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        regMeltevo.Show()
    End Sub

    ' Registrierung eines Messgeräts
    Private Sub menOptReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOptReg.Click
        frmreg.Show()
    End Sub

    Private Sub radalle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radalle.Click
        ' Each radio button passes its count to Blaetternall; radalle passes 0.
        Blaetternall(0)
    End Sub

    Private Sub rad10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad10.Click
        Blaetternall(10)
    End Sub

    Private Sub rad5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad5.Click
        Blaetternall(5)
    End Sub

    ''' <summary>
    ''' Wired to rad2, and passes 2.
    ''' </summary>
    Private Sub rad1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad2.Click
        Blaetternall(2)
    End Sub
    ''' <summary>
    ''' Adds to dtausschnitt a copy of every smaltable row whose calendar day equals tag and whose
    ''' time of day lies strictly between start and ende. Rows are added to whatever dtausschnitt
    ''' already holds.
    ''' </summary>
    Sub ausschnitt(ByVal tag As Date, ByVal start As Date, ByVal ende As Date)
        Dim thedatensatz As DataRow = smaltable.NewRow

        ' Clicking radalle in code runs Blaetternall(0) before the rows of smaltable are scanned.
        radalle.PerformClick()
        For Each thedatensatz In smaltable.Rows

            Dim myNeuerDatensatz2 As DataRow = dtausschnitt.NewRow
            Dim datetemp As Date = thedatensatz("Zeit")
            Dim tempDate As Date
            Dim tempTime As Date
            ' The day is rebuilt as a d.M.yyyy string and parsed by CDate under the current
            ' culture. The time keeps only hours and minutes, so seconds are dropped: 10:15:59
            ' compares as 10:15.
            tempDate = CDate(datetemp.Day & "." & datetemp.Month & "." & datetemp.Year)
            tempTime = CDate(datetemp.Hour & ":" & datetemp.Minute)
            ' Both ends are exclusive: with start 10:00 a row at exactly 10:00 is left out. And
            ' evaluates all of its terms; it does not short-circuit.
            If (tag.Equals(tempDate) And tempTime < (ende) And tempTime > (start)) Then
                ' Only these twelve columns are copied, so dtausschnitt must contain every one of
                ' them.
                myNeuerDatensatz2("Nummer") = thedatensatz("Nummer")
                myNeuerDatensatz2("Zeit") = thedatensatz("Zeit")
                myNeuerDatensatz2("Ptot") = thedatensatz("Ptot")
                myNeuerDatensatz2("Tmes") = thedatensatz("Tmes")
                myNeuerDatensatz2("Tmod") = thedatensatz("Tmod")
                myNeuerDatensatz2("Pmpp") = thedatensatz("Pmpp")
                myNeuerDatensatz2("Umpp") = thedatensatz("Umpp")
                myNeuerDatensatz2("Impp") = thedatensatz("Impp")
                myNeuerDatensatz2("Eta") = thedatensatz("Eta")
                myNeuerDatensatz2("Pmppv") = thedatensatz("Pmppv")
                myNeuerDatensatz2("Ftmes") = thedatensatz("Ftmes")
                myNeuerDatensatz2("Ftmod") = thedatensatz("Ftmod")


                dtausschnitt.Rows.Add(myNeuerDatensatz2)
            End If
        Next
    End Sub
    Private Sub rad100_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad100.Click
        Blaetternall(100)
    End Sub
    ''' <summary>
    ''' Each call creates a new datenbank object to run the manufacturer lookup. The
    ''' invherstellerlesen method below does the same with inverterdb.
    ''' </summary>
    Public Sub herstellerlesen()
        Dim mydatenbank As New datenbank
        mydatenbank.herstellersuchen()
    End Sub
    Public Sub invherstellerlesen()

        Dim myinvdb As New inverterdb
        myinvdb.invherstellersuchen()
    End Sub

    Private Sub cbhersteller_SelectedValueChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbhersteller.SelectedValueChanged

        ' Each module search clears the other criteria boxes, so only one search criterion is
        ' shown at a time.
        cbleistungsuche.Text = ""
        Cbartsuche.Text = ""
        cbisc.Text = ""
        cbvoc.Text = ""

        ' The selected manufacturer text is passed unchanged to modulesuchen.
        Dim htext As String = cbhersteller.SelectedItem
        Dim mydatenbank As New datenbank

        mydatenbank.modulesuchen(htext)

    End Sub

    ''' <summary>
    ''' Converts the selected cell type text into a numeric code and searches by that code.
    ''' </summary>
    Private Sub ComboBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbartsuche.SelectedValueChanged
        cbhersteller.Text = ""
        cbleistungsuche.Text = ""
        cbisc.Text = ""
        cbvoc.Text = ""
        Dim art As String
        art = Cbartsuche.SelectedItem

        Dim Artint As Integer

        ' Matches are exact and case-sensitive. For example, CIGS gives 18. Text that is not
        ' listed leaves Artint at 0, and that 0 is passed to artsuche.
        If art.Equals("mono") Then
            Artint = 1
        End If
        If art.Equals("poly") Then
            Artint = 2
        End If
        If art.Equals("a-Si (single)") Then
            Artint = 3
        End If
        If art.Equals("a-Si (tandem)") Then
            Artint = 4
        End If
        If art.Equals("a-Si (triple)") Then
            Artint = 5
        End If
        If art.Equals("CdTe") Then
            Artint = 6
        End If
        If art.Equals("EFG") Then
            Artint = 7
        End If
        If art.Equals("ribbon") Then
            Artint = 8
        End If
        If art.Equals("CIS") Then
            Artint = 9
        End If
        If art.Equals("Apex") Then
            Artint = 10
        End If
        If art.Equals("HIT") Then
            Artint = 11
        End If
        If art.Equals("µc-Si") Then
            Artint = 12
        End If
        If art.Equals("mono-LGBC") Then
            Artint = 13
        End If
        If art.Equals("µc-Si / a-Si") Then
            Artint = 14
        End If
        If art.Equals("Spheral Solar c-Si") Then
            Artint = 15
        End If
        If art.Equals("DSC") Then
            Artint = 16
        End If
        If art.Equals("CSG") Then
            Artint = 17
        End If
        If art.Equals("CIGS") Then
            Artint = 18
        End If
        If art.Equals("a-Si") Then
            Artint = 19
        End If

        Dim mydatenbank As New datenbank
        mydatenbank.artsuche(Artint)
    End Sub

    Private Sub cbleistungsuche_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbleistungsuche.SelectedValueChanged
        cbhersteller.Text = ""
        Cbartsuche.Text = ""
        cbisc.Text = ""
        cbvoc.Text = ""
        Dim lleistung As String
        lleistung = cbleistungsuche.SelectedItem



        ' The top entry searches a fixed range of 1400 to 9999. Any other entry must be a whole
        ' number and gives a range of ±10 %.
        If lleistung.Equals("> 1500") Then
            Dim mydatenbank As New datenbank
            Dim max, min As Integer
            min = 1400
            max = 9999
            mydatenbank.leistungssuche(min, max)

        Else
            Dim mydatenbank2 As New datenbank
            Dim max, min As Integer
            ' Assigning the Double product to an Integer rounds it: 200 gives 180 to 220, and 205
            ' gives 184.5 → 184 (banker's rounding) to 225.5 → 226.
            min = CInt(lleistung) * 0.9
            max = CInt(lleistung) * 1.1
            mydatenbank2.leistungssuche(min, max)

        End If

    End Sub

    ''' <summary>
    ''' Finds the dtmodul row whose Name equals the double-clicked cell. This only matches if that
    ''' cell holds a module name. The row is copied into dtauswahl and the module globals are set
    ''' for the calculation.
    ''' </summary>
    Private Sub dgvdb_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvdb.CellDoubleClick
        Try

            ' dtconfig is also cleared, so a new module choice removes any existing configuration
            ' rows.
            dtauswahl.Rows.Clear()
            dtconfig.Rows.Clear()
            Dim modul As String = dgvdb.CurrentCell.Value
            ' Only one dtauswahl row is created before the loop, so only one match can be added. A
            ' second row with the same name would make Rows.Add throw, and the empty Catch would
            ' swallow it.
            Dim datensatz As DataRow = dtmodul.NewRow
            Dim datensatz2 As DataRow = dtauswahl.NewRow
            For Each datensatz In dtmodul.Rows

                If datensatz("Name").Equals(modul) Then
                    dblmodulUmpp = 0
                    dblmodulImpp = 0
                    dblmodulUoc = 0
                    dblmodulisc = 0
                    dblmodulPmpp = 0
                    dblmodulTkU = datensatz("Coefficient_Voltage")
                    dblmodulTkI = datensatz("Coefficient_Current")
                    dblmoduleta = datensatz("Efficiency in %")
                    dblmodullength = datensatz("Length")
                    dblmodulwidth = datensatz("Width")

                    datensatz2("Name") = datensatz("Name")
                    datensatz2("Type") = datensatz("Type")
                    datensatz2("Nominal_Power") = datensatz("Nominal_Power")
                    datensatz2("Vmpp") = datensatz("Vmpp")
                    datensatz2("Impp") = datensatz("Impp")
                    datensatz2("Voc") = datensatz("Voc")
                    datensatz2("Isc") = datensatz("Isc")
                    datensatz2("Coefficient_Voltage") = datensatz("Coefficient_Voltage")
                    datensatz2("Coefficient_Current") = datensatz("Coefficient_Current")
                    datensatz2("Efficiency in %") = datensatz("Efficiency in %")
                    datensatz2("Length") = datensatz("Length")
                    datensatz2("Width") = datensatz("Width")

                    dblmodulUmpp = datensatz("Vmpp")
                    dblmodulImpp = datensatz("Impp")
                    dblmodulUoc = datensatz("Voc")
                    dblmodulisc = datensatz("Isc")
                    dblmodulPmpp = datensatz("Nominal_Power")
                    dblmoduleta = datensatz("Efficiency in %")
                    ' Choosing a module resets the layout to one module, one module per string and
                    ' one string.
                    intmodulanzahl = 1
                    intAnzModulString = 1
                    intAnzString = 1
                    dtauswahl.Rows.Add(datensatz2)
                    dgvauswahl.DataSource = dtauswahl
                    boolSolarmodulgewählt = True
                    modulname = modul
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnModulClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModulClear.Click

        dtmodul.Rows.Clear()
        dtauswahl.Rows.Clear()
        ' Wie ohne Auswahl: die Werte des gelöschten Moduls rechnen nicht weiter.
        boolSolarmodulgewählt = False
        dblmodulUmpp = 0
        dblmodulImpp = 0
        dblmodulUoc = 0
        dblmodulisc = 0
        dblmodulPmpp = 0

    End Sub

    Private Sub cbinverterhersteller_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbinverterhersteller.SelectedValueChanged
        cbinvLeistung.Text = ""
        cbeingangsspannung.Text = ""
        dgvinverter.DataSource = Nothing
        Dim htext As String = cbinverterhersteller.SelectedItem


        Dim myinverterdb As New inverterdb
        myinverterdb.Invertersuchen(htext)
    End Sub

    Private Sub cbinvLeistung_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbinvLeistung.SelectedValueChanged
        cbinverterhersteller.Text = ""
        cbeingangsspannung.Text = ""
        Dim lleistung As String
        lleistung = cbinvLeistung.SelectedItem
        Dim myinverterdb As New inverterdb

        ' Inverter power presets: the top entry gives 1400 to 10000, "<5" gives 1 to 6, and any
        ' other entry must be a whole number and gives ±10 % with Integer rounding as in the
        ' module power search.
        If lleistung.Equals("> 1500") Then

            Dim max, min As Integer
            min = 1400
            max = 10000
            myinverterdb.invleistungssuche(min, max)

        ElseIf lleistung.Equals("<5") Then
            Dim max, min As Integer
            min = 1
            max = 6
            myinverterdb.invleistungssuche(min, max)

        Else

            Dim max, min As Integer
            min = CInt(lleistung) * 0.9
            max = CInt(lleistung) * 1.1
            myinverterdb.invleistungssuche(min, max)


        End If
    End Sub

    Private Sub btninvClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btninvClear.Click

        ' The dblInv* values from the last selection are left unchanged. Only the flag shows that
        ' no inverter is currently chosen.
        dtinvauswahl.Rows.Clear()
        dtinverter.Rows.Clear()
        boolInvertergewählt = False
    End Sub

    Private Sub dgvinverter_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvinverter.CellDoubleClick
        dtinvauswahl.Clear()
        Dim inv As String = dgvinverter.CurrentCell.Value
        Dim datensatz As DataRow = dtinverter.NewRow

        Dim datensatz2 As DataRow = dtinvauswahl.NewRow
        ' With no match, dtinvauswahl is left empty and boolInvertergewählt keeps its previous
        ' value.
        For Each datensatz In dtinverter.Rows
            If datensatz("Name").Equals(inv) Then

                datensatz2("Name") = datensatz("name")
                strInvNAme = datensatz("name")
                datensatz2("Nominal_Power") = datensatz("Nominal_Power")
                dblInvNomPower = datensatz("Nominal_Power")
                datensatz2("Mpp from") = datensatz("Mpp from")
                dblInvMPPfrom = datensatz("Mpp from")
                datensatz2("Mpp to") = datensatz("Mpp to")
                dblInvMppto = datensatz("Mpp to")
                datensatz2("effectiveness_5") = datensatz("effectiveness_5")
                dblInvEff5 = datensatz("effectiveness_5")
                datensatz2("effectiveness_10") = datensatz("effectiveness_10")
                dblInvEff10 = datensatz("effectiveness_10")
                datensatz2("effectiveness_20") = datensatz("effectiveness_20")
                dblInvEff20 = datensatz("effectiveness_20")
                datensatz2("effectiveness_30") = datensatz("effectiveness_30")
                dblInvEff30 = datensatz("effectiveness_30")
                datensatz2("effectiveness_50") = datensatz("effectiveness_50")
                dblInvEff50 = datensatz("effectiveness_50")
                datensatz2("effectiveness_100") = datensatz("effectiveness_100")
                dblInvEff100 = datensatz("effectiveness_100")
                datensatz2("Input Voltage") = datensatz("Input Voltage")

                dtinvauswahl.Rows.Add(datensatz2)
                boolInvertergewählt = True
                Dim bla As String
                If boolInvertergewählt = True Then
                    bla = datensatz("name")
                End If
                dgvinverterauswahl.DataSource = dtinvauswahl
            End If


        Next
    End Sub

    Private Sub btnproopen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnproopen.Click
        With OpenProjekt
            .Title = res.Read_ResX(language, 326)
            .InitialDirectory = .RestoreDirectory
            .RestoreDirectory = True
            .Filter = "Projektdaten (*.prj)|*.prj|Alle Dateien(*.*)|*.*"
            ' CheckFileExists is off, so a name that does not exist yet can be entered.
            ' Projekt_erstellen receives the name, with .prj added when no extension is typed.
            .CheckFileExists = False
            .CheckPathExists = True
            .DefaultExt = "prj"
            .AddExtension = True

            ' Cancelling shows a resource message, returns early and leaves dateiProjekt as it
            ' was.
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                MsgBox(res.Read_ResX(language, 177))
                Exit Sub
            Else
                dateiProjekt = .FileName
            End If
        End With
        Projekt_erstellen(dateiProjekt)
    End Sub
    Private Sub cbisc_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbisc.SelectedValueChanged

        cbhersteller.Text = ""
        Cbartsuche.Text = ""
        cbleistungsuche.Text = ""
        cbvoc.Text = ""
        Dim isccurrent As String
        isccurrent = cbisc.SelectedItem
        Dim mydatenbank As New datenbank
        Dim max, min As Integer
        ' The selected item is converted implicitly from text to a number, and the bounds are
        ' rounded to whole numbers: 8 gives 7.2 → 7 and 8.8 → 9, which makes the searched current
        ' range whole amperes only.
        min = isccurrent * 0.9
        max = isccurrent * 1.1
        mydatenbank.Kurzsuche(min, max)

    End Sub
    Private Sub cbvoc_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbvoc.SelectedValueChanged
        cbhersteller.Text = ""
        Cbartsuche.Text = ""
        cbleistungsuche.Text = ""
        cbisc.Text = ""
        Dim iscvoc As String
        iscvoc = cbvoc.SelectedItem
        Dim mydatenbank As New datenbank
        Dim max, min As Integer
        ' Same ±10 % rounding applied to the selected open-circuit voltage; for example 40 gives
        ' 36 to 44.
        min = iscvoc * 0.9
        max = iscvoc * 1.1
        mydatenbank.leersuche(min, max)
    End Sub

    Private Sub ComboBox1_SelectedValueChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbeingangsspannung.SelectedValueChanged
        ' Only the manufacturer box is cleared here. The power box keeps its text.
        cbinverterhersteller.Text = ""
        Dim invei As String
        invei = cbeingangsspannung.SelectedItem
        Dim invdb As New inverterdb
        Dim max, min As Integer
        min = CInt(invei) * 0.9
        max = CInt(invei) * 1.1
        invdb.InvEingangsSpannungSuchen(min, max)
    End Sub

    Private Sub chcausschnitt_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' If chcStringa already equals "ChcInverter", nothing happens.
        If chcStringa = "ChcInverter" Then
            Exit Sub
        End If
        ' Toggles ChcPmppv, then runs checkboxcheck, Diagramm and checkcolor in that order while
        ' the buttons are disabled.
        buttonKickOff()
        If ChcPmppv.CheckState = CheckState.Checked Then
            ChcPmppv.CheckState = CheckState.Unchecked
        Else
            ChcPmppv.CheckState = CheckState.Checked
        End If
        chcString = "ChcInverter"
        checkboxcheck()
        Diagramm()
        checkcolor()

        buttonKickOn()
    End Sub

    Private Sub btnausschnitt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub btnnexteingabe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnnexteingabe.Click
        ' Each navigation button brings one tab page to the front and sizes it to the stored
        ' screen width and to the height minus 100 pixels; for example, 1920×1080 gives 1920×980.
        tabdb.BringToFront()
        tabdb.Show()
        tabdb.Size = New System.Drawing.Size(intaufloesungBreit, intAufloesungHoch - 100)
        Refresh()
    End Sub

    Private Sub btnnextinverter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnnextinverter.Click
        ' Unlike btnnexteingabe, this one and the two handlers below also give the tab page focus.
        tabcalc.BringToFront()
        tabcalc.Show()
        tabcalc.Focus()
        tabcalc.Size = New System.Drawing.Size(intaufloesungBreit, intAufloesungHoch - 100)

        Refresh()

    End Sub

    Private Sub btnpreinverter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnpreinverter.Click
        tabdb.BringToFront()
        tabdb.Show()
        tabdb.Focus()
        tabdb.Size = New System.Drawing.Size(intaufloesungBreit, intAufloesungHoch - 100)
        Refresh()
    End Sub

    Private Sub btnpremodul_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnpremodul.Click
        tabEingabe.BringToFront()
        tabEingabe.Show()
        tabEingabe.Focus()
        tabEingabe.Size = New System.Drawing.Size(intaufloesungBreit, intAufloesungHoch - 100)
        Refresh()
    End Sub

End Class
