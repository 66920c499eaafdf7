' Handles startup and shutdown of the main window. On load it starts the splash screen on its own
' STA thread and records the process bitness and program folder. It then picks a UI language from
' the current culture, builds the data tables, grids, charts and localized captions, sizes the
' form to the primary screen's working area and finally calls FirstQuestion. Startsprache must run
' before read_Language, because it sets strCBOLANG, which read_Language turns into the language
' code that every later res.Read_ResX lookup uses. On close the user is asked about saving when
' einlesenOK is set, and the process then ends with End. buttonKickOn and buttonKickOff switch the
' navigation and calculation buttons together with the whole form's Enabled state.
Imports System.IO
Imports System.Math 'Für mathematische Operation
Imports System.Threading
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Globalization
Imports PellaRix.Quateto
Imports ChartFX.WinForms
Imports ChartFX.WinForms.Adornments

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    ''''Abfrage ob Projekt gespeichert werden soll oder nicht
    Private Sub frmPellaRix_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Holds the user's answer to the save prompt; it is only read when measured data has been
        ' read in.
        Dim consequentButtonresponse As DialogResult

        ' The save question appears only when einlesenOK is True; otherwise closing goes straight
        ' to the shutdown branch below.
        If einlesenOK = True Then
            ' Text 129 comes from the resource table for the current language code, so
            ' read_Language must already have set language for this prompt to appear in the chosen
            ' language.
            consequentButtonresponse = MessageBox.Show(res.Read_ResX(language, 129), "", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

            Select Case consequentButtonresponse
                Case DialogResult.Yes 'Speicher Auswertung
                    ' Saving runs synchronously, so the process does not reach End below until
                    ' ProjektSpeichern returns.
                    Call ProjektSpeichern()
                Case DialogResult.No 'Auswertung nicht speichern
                Case DialogResult.Cancel 'Abbruch des schliessens
                    Exit Sub
            End Select
        End If

        ' Both branches end the process with End, so nothing runs after this handler; the only
        ' difference is that Zeitsetzer2 is called first when zeitregOK is True.
        If zeitregOK = False Then
            End
        Else
            Call Zeitsetzer2()
            End
        End If

    End Sub
    ''' <summary>
    ''' Runs on Thread1 so that the splash screen's modal loop does not block the load handler;
    ''' ShowDialog returns only when the splash form closes.
    ''' </summary>
    Sub autostart()

        splashscreen.ShowDialog()

    End Sub

    ''Start des Programms. Abfrage von Betriebssystem, load für splashscreen, erstellen von form-ausrichtung für monitorauflösung
    Private Sub PellaRix_load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any exception in the startup sequence lands in the Catch block below, which closes the
        ' splash, reports the process bitness and ends the program.
        Try

            ' The splash thread starts first, so the splash is visible while the tables, database
            ' reads and captions below are prepared.
            Thread1 = New System.Threading.Thread(AddressOf autostart)
            ' The apartment state must be set before Start, because it cannot be changed once the
            ' thread runs, and Windows Forms dialogs need a single-threaded apartment.
            Thread1.SetApartmentState(System.Threading.ApartmentState.STA)
            Thread1.Start()

            ' Stored so that the error message in the Catch block can name the bitness, e.g. "64
            ' Bit Version" in a 64-bit process.
            OSversion = GetCpuMode()


            ' propfad is the directory of the running executable; it is set before ort() is
            ' called.
            propfad = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
            Call ort()

            ''****************************Sprache Anpassen***********************************
            Call Startsprache()
            ' Must follow Startsprache, because it turns strCBOLANG into the language code and
            ' culture that all res.Read_ResX calls below depend on.
            Call read_Language()


            '******************************Tabellen erstellen**********************************
            Call erstelleTabelle() 'Berechnung
            Call erstelleausschnitt() 'Ausschnitt von 20 Datensätzen
            Call erstellesmaltable() 'Berechnung
            ' Each addcustom call comes right after the create call for its table. read_Language,
            ' which runs earlier in this handler, calls the same three routines, so here they run
            ' again once the matching create calls have finished.
            Call addcustomsmaltable() 'Zuweisung der benutzerdefinierten Ergebnisüberschriften und Tooltipps
            Call erstelleresultParttable() 'erstelle resultPartTable
            Call addcustomresulttable() 'Zuweisung der benutzerdefinierten Ergebnisüberschriften und Tooltipps
            Call erstelleresultAlltable() 'erstelle resultAllTable
            Call addcustomresultalltable() 'Zuweisung der benutzerdefinierten Ergebnisüberschriften und Tooltipps
            Call herstellerlesen() 'lesen der WRname aus kennlinienDB.mdb Datenbank
            Call InverterErgerstellen() 'Erstellen der Invertertabelle
            Call invherstellerlesen() 'Auswahl der Invertertabelle laut Datenbank

            'Datagrid materialisieren
            Call erstelleProjektErgebnisse() 'Projektdaten Materialisieren
            Call anpassenPrjErgebnisse() 'Coloumnwidth und HeaderStyle

            ' Each grid is bound to its table's DefaultView, so sorting or filtering applied to
            ' the view appears in the grid without changing the table rows.
            dgSmaltable2.DataSource = smaltable.DefaultView
            ' Monos DataGrid wirft, wenn sich die Position seiner Liste ändert, solange es kein Handle hat
            ' (sein Register ist noch nicht gezeigt), und baut dann seine Zeilen nicht auf.
            Dim dgGriff As IntPtr = dgSmaltable2.Handle
            dgResultPartTable.DataSource = resultPartTable.DefaultView
            dgResultAllTable.DataSource = resultAllTable.DefaultView

            ''''''''''''''erstellen der Charts
            Call erstelleDiagramm()
            ' EmptyDiagram is also called at the end of read_Language; here it runs after
            ' erstelleDiagramm has created the charts.
            Call EmptyDiagram()
            ' These three flags become True only after every earlier step has run without
            ' throwing; if startup fails, the Catch path ends the program before they are set.
            sprachenmerker = True
            Anzeigenmerker = True
            Ggeszeit = True

            ' Places the form at the top-left corner of the screen before its size is adjusted to
            ' the working area below.
            Me.Location = New Point(0, 0)

            ''Leeren Enable oder Disable der Menüstripbuttons
            MenuItem8.Text = "Extras"
            MenuItem8.Visible = True
            MenuItem7.Visible = True
            MenuItem6.Visible = True
            MenuItem11.Visible = True
            MenuItem11.Text = "Printer settings"
            ' Caption 360 is also set in read_Language; this line assigns it again in the current
            ' language.
            grpanzeigeds.Text = res.Read_ResX(language, 360)
            ' rad100 starts as the checked option of the grpanzeigeds group.
            rad100.Checked = True

            btnproopen.Text = res.Read_ResX(language, 326)
            ' A fixed English text that replaces the localized text 500 assigned to this button in
            ' read_Language.
            btnnextmodul.Text = "Next"
            btnTablespeichern.Visible = False

            lblberech.Text = res.Read_ResX(language, 358)
            lblgele.Text = res.Read_ResX(language, 359)


            ' The step navigation buttons and the txtabgelesen status bar start hidden.
            btnnexteingabe.Visible = False
            btnnextmodul.Visible = False
            btnnextinverter.Visible = False
            btnpremodul.Visible = False
            btnpreinverter.Visible = False
            btnprecalc.Visible = False
            txtabgelesen.Visible = False
            Call dterstellen()

            ''''''''''''''Auflösungsanpassung
            tabEingabe.BackColor = Color.FromArgb(255, 255, 170)
            ' The same light yellow as tabEingabe and the three start buttons below, given as RGB
            ' 255, 255, 170.
            Me.BackColor = Color.FromArgb(255, 255, 170)

            ' WorkingArea is the primary screen minus taskbars and docked bars, e.g. a 1920x1080
            ' screen with a 40-pixel taskbar at the bottom gives 1920x1040, and these are the
            ' values passed to GroesseAnpassen.
            Dim bildausrechnung As Rectangle = Screen.PrimaryScreen.WorkingArea
            intaufloesungBreit = bildausrechnung.Width
            intAufloesungHoch = bildausrechnung.Height

            Dim BildschirmAnpassung As New BildschirmAnpassung
            BildschirmAnpassung.GroesseAnpassen(intaufloesungBreit, intAufloesungHoch)
            ' After the resize, grpsprache is raised above any controls that overlap it.
            grpsprache.BringToFront()
            btnproopen.BackColor = Color.FromArgb(255, 255, 170)
            btnMesswerte_einlesen.BackColor = Color.FromArgb(255, 255, 170)
            btnMeltevo_auslesen.BackColor = Color.FromArgb(255, 255, 170)

            ' FirstQuestion is the last startup step, so it runs with tables, grids, captions and
            ' layout already in place.
            FirstQuestion()

        Catch ex As Exception
            ' Erst den Startbildschirm schließen und seinen Thread enden lassen (Join wartet höchstens so
            ' lange wie er auf Thread1): malte er noch, während die Meldung gezeigt und geschlossen
            ' wurde, oder lief er bei End noch, stürzte Mono manchmal ab (eine Region doppelt
            ' freigegeben) oder endete erst nach Sekunden.
            StartbildschirmSchliessen = True
            Thread1.Join(5000)
            ' If the exception occurred before GetCpuMode ran, OSversion is still Nothing and the
            ' & concatenation leaves an empty gap in the message.
            MessageBox.Show("Error occured at starting process! You use a " & OSversion & " of Microsoft Windows! Please check if PellaRix is installed in the same version!" & vbCr)
            ' End, wie beim Schließen: Application.Exit im Load wirft unter Mono (NullReferenceException).
            ' Vorher das Hauptfenster freigeben, das die Meldung besitzt: sonst löst Monos Finalizer sie
            ' nach der X-Verbindung von ihm (ObjectDisposedException, Exit-Code 255).
            Me.Dispose()
            End

        End Try

    End Sub
    Private Function GetCpuMode() As String
        ' IntPtr.Size gives the bitness of the running process
        If IntPtr.Size = 8 Then
            ' IntPtr is 8 bytes in a 64-bit process and 4 bytes in a 32-bit one, so a 32-bit
            ' process on 64-bit Windows still reports "32 Bit Version".
            Return "64 Bit Version"
        Else
            Return "32 Bit Version"
        End If
    End Function

    Private Sub PellaRix_Frm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub

    ''' <summary>
    ''' Reverses buttonKickOff for the same eight buttons and for the form itself, and also hides
    ''' Fortschrittsleiste and turns off sorting in dgSmaltable2, neither of which buttonKickOff
    ''' touches.
    ''' </summary>
    Sub buttonKickOn()

        btnFfwd.Enabled = True
        btnFwd.Enabled = True
        btnRwd.Enabled = True
        btnFrwd.Enabled = True
        btnMesswerte_einlesen.Enabled = True
        btnBerechnung.Enabled = True
        btnrwd2.Enabled = True
        btnfwd2.Enabled = True

        Me.Fortschrittsleiste.Visible = False
        Me.Enabled = True
        ' Header-click sorting in dgSmaltable2 stays off whenever the controls are switched back
        ' on.
        dgSmaltable2.AllowSorting = False

    End Sub
    ''' <summary>
    ''' While Me.Enabled is False the whole form ignores input until buttonKickOn sets it back, so
    ''' the two calls must be used as a pair around the work they guard.
    ''' </summary>
    Sub buttonKickOff()
        btnFfwd.Enabled = False
        btnFwd.Enabled = False
        btnRwd.Enabled = False
        btnfwd2.Enabled = False
        btnFrwd.Enabled = False
        btnrwd2.Enabled = False

        btnMesswerte_einlesen.Enabled = False
        btnBerechnung.Enabled = False

        Me.Enabled = False


    End Sub

    ''' <summary>
    ''' Chooses the UI language from the first two letters of the current culture name, e.g. "fr-CH"
    ''' gives "fr", which sets strCBOLANG to "French" and checks menOptSprFr. For any other prefix,
    ''' such as "nl", strCBOLANG and the menu checks keep their earlier state.
    ''' </summary>
    Sub Startsprache()
        ' Mid counts from 1, so this takes the first two characters of the culture name.
        Dim language5 As String = Mid(CultureInfo.CurrentCulture.ToString, 1, 2)
        If language5 = "de" Then
            strCBOLANG = "Deutsch"
            menOptSprDe.Checked = True
        ElseIf language5 = "en" Then
            strCBOLANG = "English"
            menOptSprEn.Checked = True
        ElseIf language5 = "it" Then
            strCBOLANG = "Italiano"
            menOptSprIt.Checked = True
        ElseIf language5 = "es" Then
            strCBOLANG = "Espanol"
            menOptSprEs.Checked = True
        ElseIf language5 = "fr" Then
            strCBOLANG = "French"
            menOptSprFr.Checked = True
        End If

    End Sub
    ''' <summary>
    ''' Maps strCBOLANG to two codes: language, the key for every res.Read_ResX lookup, and
    ''' language1, the culture set on the current thread. It then rebuilds the captions, tooltips
    ''' and menu texts of this form and of frmwr, frmeta, frminfo, frmreg and frmspeicherort.
    ''' Example: "Espanol" gives language "es", the culture es-ES and Make_ResX("es").
    ''' </summary>
    Sub read_Language()
        Dim language1 As String

        ' res1 is a local StringRes used only for Make_ResX; every lookup below goes through the
        ' res field.
        Dim res1 As New PellaRix.Quateto.StringRes

        ' Only these five names are mapped; each value that Startsprache can assign to strCBOLANG
        ' matches one of them.
        Select Case strCBOLANG
            Case "Deutsch"
                language = "de"
                language1 = "de-DE"
                res1.Make_ResX("de")

            Case "English"
                ' For English and Italiano the resource code and the culture differ: texts come
                ' from "gb" or "it", while number and date formatting follows de-DE, e.g. a
                ' decimal comma.
                language = "gb"
                language1 = "de-DE"
                res1.Make_ResX("gb")
            Case "Espanol"
                language = "es"
                language1 = "es-ES"
                res1.Make_ResX("es")
            Case "Italiano"
                language = "it"

                language1 = "de-DE"
                res1.Make_ResX("it")
            Case "French"
                language = "fr"

                language1 = "fr-FR"
                res1.Make_ResX("fr")

        End Select
        ' These two captions are fixed native language names with accents and are the same in
        ' every UI language.
        menOptSprFr.Text = "Français"
        menOptSprEs.Text = "Español"
        currCult = New System.Globalization.CultureInfo(language1)
        ' Only CurrentCulture of the current thread is set, which controls number and date
        ' formatting; CurrentUICulture is left unchanged.
        System.Threading.Thread.CurrentThread.CurrentCulture = currCult


        ' Calling the three addcustom routines here refreshes the custom result headings and
        ' tooltips in the newly selected language.
        Call addcustomresultalltable()

        Call addcustomresulttable()

        Call addcustomsmaltable()

        ' From here on each control text and tooltip is looked up by number in the resource table
        ' for language, e.g. text 5 for btnBerechnung and text 6 for its tooltip; numbers such as
        ' 443 and 444 are shared by several buttons.
        btnTablespeichern.Text = res.Read_ResX(language, 1)
        alleToolTips.SetToolTip(btnTablespeichern, res.Read_ResX(language, 2))

        btnBerechnung.Text = res.Read_ResX(language, 5)
        alleToolTips.SetToolTip(btnBerechnung, res.Read_ResX(language, 6))

        alleToolTips.SetToolTip(btnFfwd, res.Read_ResX(language, 7))
        alleToolTips.SetToolTip(btnFrwd, res.Read_ResX(language, 8))
        alleToolTips.SetToolTip(btnFwd, res.Read_ResX(language, 9))
        alleToolTips.SetToolTip(btnRwd, res.Read_ResX(language, 10))

        ' Controls on frmwr and frmeta are set from here as well, so a language change reaches
        ' those forms through this routine.
        frmwr.btnWRlinie.Text = res.Read_ResX(language, 11)
        frmwr.alleToolTips.SetToolTip(frmwr.btnWRlinie, res.Read_ResX(language, 12))

        frmeta.btnKennlinie_laden.Text = res.Read_ResX(language, 13)
        frmwr.btnWRlineopen.Text = res.Read_ResX(language, 13)
        frmwr.alleToolTips.SetToolTip(frmwr.btnWRlineopen, res.Read_ResX(language, 14))
        frmeta.alleToolTips.SetToolTip(frmeta.btnKennlinie_laden, res.Read_ResX(language, 14))

        frmeta.btnKennlinie_Speichern.Text = res.Read_ResX(language, 15)
        frmwr.btnWRlinesave.Text = res.Read_ResX(language, 15)
        frmeta.alleToolTips.SetToolTip(frmeta.btnKennlinie_Speichern, res.Read_ResX(language, 16))
        frmwr.alleToolTips.SetToolTip(frmwr.btnWRlinesave, res.Read_ResX(language, 16))

        btnMesswerte_einlesen.Text = res.Read_ResX(language, 17)
        alleToolTips.SetToolTip(btnMesswerte_einlesen, res.Read_ResX(language, 18))

        frmeta.btnCloseEta.Text = res.Read_ResX(language, 43)
        frmeta.alleToolTips.SetToolTip(frmeta.btnCloseEta, res.Read_ResX(language, 44))

        frmwr.btnwrclose.Text = res.Read_ResX(language, 43)
        frmwr.alleToolTips.SetToolTip(frmwr.btnwrclose, res.Read_ResX(language, 44))

        ' The final tooltip on GrpQualitaet is text 119, which is assigned a few lines below and
        ' replaces this fixed German text.
        alleToolTips.SetToolTip(GrpQualitaet, "Schwachlichverhalten des Moduls festlegen")
        tabEingabe.Text = res.Read_ResX(language, 20)
        tabWerte.Text = res.Read_ResX(language, 21)
        tabChart.Text = res.Read_ResX(language, 25)
        tabResultpart.Text = res.Read_ResX(language, 84)
        tabResultall.Text = res.Read_ResX(language, 26)


        tabEingabe.ToolTipText = res.Read_ResX(language, 28)
        tabWerte.ToolTipText = res.Read_ResX(language, 29) 'Tooltipp für Eingabe und Darstellung eingelesene Werte Tabelle
        tabChart.ToolTipText = res.Read_ResX(language, 33) 'Tooltipp auswertung mit Diagramm


        dgResultPartTable.CaptionText = res.Read_ResX(language, 84) 'Captiontext mit Anzeige der Kennlinie des WR für jeden Arbeitspunkt angelegen
        tabResultpart.ToolTipText = res.Read_ResX(language, 85)
        tabResultall.ToolTipText = res.Read_ResX(language, 34) 'Tooltipp mit Projekt-Berechnung-Kennzahlen-Darstellung

        grpVerluste.Text = res.Read_ResX(language, 109)
        alleToolTips.SetToolTip(grpVerluste, res.Read_ResX(language, 110))
        grpAufstellung.Text = res.Read_ResX(language, 111)

        dgResultAllTable.CaptionText = res.Read_ResX(language, 113)
        alleToolTips.SetToolTip(dgResultAllTable, res.Read_ResX(language, 114))

        GrpQualitaet.Text = res.Read_ResX(language, 118)
        alleToolTips.SetToolTip(GrpQualitaet, res.Read_ResX(language, 119))

        frmwr.lblWRu2.Text = res.Read_ResX(language, 35)
        'Tooltipp anpassen
        frmwr.alleToolTips.SetToolTip(frmwr.lblWRu2, res.Read_ResX(language, 27))
        frmwr.lblWRu1.Text = res.Read_ResX(language, 39)
        frmwr.alleToolTips.SetToolTip(frmwr.lblWRu1, res.Read_ResX(language, 40))

        frmwr.lblWRu3.Text = res.Read_ResX(language, 41)
        frmwr.alleToolTips.SetToolTip(frmwr.lblWRu3, res.Read_ResX(language, 42))

        frmwr.lblWRNennP.Text = res.Read_ResX(language, 45)
        frmwr.alleToolTips.SetToolTip(frmwr.lblWRNennP, res.Read_ResX(language, 46))

        frmwr.lblWrUmin.Text = res.Read_ResX(language, 47)
        frmwr.alleToolTips.SetToolTip(frmwr.lblWrUmin, res.Read_ResX(language, 48))

        frmwr.lblWrUmax.Text = res.Read_ResX(language, 49)
        frmwr.alleToolTips.SetToolTip(frmwr.lblWrUmax, res.Read_ResX(language, 50))

        frmwr.lblWRKennlinienname.Text = res.Read_ResX(language, 53)
        frmwr.alleToolTips.SetToolTip(frmwr.lblWRKennlinienname, res.Read_ResX(language, 54))

        lblMesszeitraum.Text = res.Read_ResX(language, 59)

        menProj.Text = res.Read_ResX(language, 60)
        grpanzeige.Text = res.Read_ResX(language, 61)
        menAnz.Text = res.Read_ResX(language, 61)
        menOpt.Text = res.Read_ResX(language, 62)
        menKen.Text = res.Read_ResX(language, 64)
        menProjOff.Text = res.Read_ResX(language, 65)
        menProjSpei.Text = res.Read_ResX(language, 66)
        cbanzegewoche.Text = res.Read_ResX(language, 69)
        cbanzeigegesamt.Text = res.Read_ResX(language, 67)
        cbanzeigemonat.Text = res.Read_ResX(language, 68)
        cbanzeigetag.Text = res.Read_ResX(language, 70)
        menAnzgesZeit.Text = res.Read_ResX(language, 67)
        menAnzMonat.Text = res.Read_ResX(language, 68)
        menAnzWoche.Text = res.Read_ResX(language, 69)
        menAnzTag.Text = res.Read_ResX(language, 70)
        menOptSpr.Text = res.Read_ResX(language, 71)
        menKenModul.Text = res.Read_ResX(language, 74)
        MenKenWR.Text = res.Read_ResX(language, 75)

        lblModultoleranz.Text = res.Read_ResX(language, 76)
        lblMissmatching.Text = res.Read_ResX(language, 77)

        lblWRVerluste.Text = res.Read_ResX(language, 79)
        lblACVerluste.Text = res.Read_ResX(language, 80)
        lblKabelVerluste.Text = res.Read_ResX(language, 81)
        lblGesamtVerlust.Text = res.Read_ResX(language, 82)
        cbBenDefWRnutzen.Text = res.Read_ResX(language, 83)


        lblSMesszeitraum.Text = res.Read_ResX(language, 86)
        menOptSpr.Text = res.Read_ResX(language, 87)

        lblStatus_Anzeige.Text = res.Read_ResX(language, 89)
        alleToolTips.SetToolTip(lblStatus_Anzeige, res.Read_ResX(language, 90))
        ChcImpp.Text = res.Read_ResX(language, 91)
        ChcUmpp.Text = res.Read_ResX(language, 92)
        ChcPtot.Text = res.Read_ResX(language, 93)
        ChcPmpp.Text = res.Read_ResX(language, 94)
        ChcTmes.Text = res.Read_ResX(language, 95)
        ChcTmod.Text = res.Read_ResX(language, 96)
        ChcPmppv.Text = res.Read_ResX(language, 97)
        alleToolTips.SetToolTip(ChcPmppv, res.Read_ResX(language, 98))

        frmeta.Text = res.Read_ResX(language, 99)
        frmwr.Text = res.Read_ResX(language, 100)
        frmwr.grpETAWR.Text = res.Read_ResX(language, 101)
        frmeta.dgEtak.CaptionText = res.Read_ResX(language, 108)
        alleToolTips.SetToolTip(grpAufstellung, res.Read_ResX(language, 121))
        radAuf3cmneu.Text = res.Read_ResX(language, 131)
        radAUFfrei.Text = res.Read_ResX(language, 132)
        alleToolTips.SetToolTip(radAUFfrei, res.Read_ResX(language, 133))
        radAUfisoliert.Text = res.Read_ResX(language, 134)
        alleToolTips.SetToolTip(radAUfisoliert, res.Read_ResX(language, 135))
        btnFrwd.Text = res.Read_ResX(language, 534)
        btnRwd.Text = res.Read_ResX(language, 444)
        btnFfwd.Text = res.Read_ResX(language, 533)
        btnFwd.Text = res.Read_ResX(language, 443)
        btnfwd2.Text = res.Read_ResX(language, 443)
        btnrwd2.Text = res.Read_ResX(language, 444)

        ' Panels are addressed by index 0 to 5, so txtabgelesen must have at least six panels or
        ' these lines throw.
        txtabgelesen.Panels(0).Text = res.Read_ResX(language, 144)   '"Action"
        txtabgelesen.Panels(0).ToolTipText = res.Read_ResX(language, 145) 'Ereignisaufzeichnung im Vorgang!
        txtabgelesen.Panels(1).Text = res.Read_ResX(language, 146)   '"Date/ Time"
        txtabgelesen.Panels(1).ToolTipText = res.Read_ResX(language, 147) 'Datumanzeige nur des strArbeitsverzeichnis
        txtabgelesen.Panels(2).Text = res.Read_ResX(language, 148)   '"Support Files"
        txtabgelesen.Panels(2).ToolTipText = res.Read_ResX(language, 149) 'unterstützende Dateien wie (Bsp. Fachbegriffe)
        txtabgelesen.Panels(3).ToolTipText = res.Read_ResX(language, 150) 'Ereignisaufzeichnung wie: Kompilierung, Lesen, Schreiben, Rechnen
        txtabgelesen.Panels(4).ToolTipText = res.Read_ResX(language, 151) 'Exceltabelle
        txtabgelesen.Panels(5).ToolTipText = res.Read_ResX(language, 190)


        ' strAufstellung and strqualitaet store localized texts in fields rather than in controls,
        ' so they change only when read_Language runs again.
        strAufstellung = res.Read_ResX(language, 185)
        strqualitaet = res.Read_ResX(language, 181)
        Me.Text = res.Read_ResX(language, 285)
        frminfo.btnCloseInfo.Text = res.Read_ResX(language, 286)
        frmreg.btnRegCancel.Text = res.Read_ResX(language, 301)
        frmreg.btnRegOk.Text = res.Read_ResX(language, 302)
        frmreg.Text = res.Read_ResX(language, 303)
        ' The registration label joins texts 304, 305 and 306 with line feeds, so it shows three
        ' lines.
        frmreg.lblReg.Text = res.Read_ResX(language, 304) & vbLf & res.Read_ResX(language, 305) & vbLf & res.Read_ResX(language, 306)
        menOptReg.Text = res.Read_ResX(language, 316)
        menOptTemp.Text = res.Read_ResX(language, 329)

        menOptTempCels.Text = res.Read_ResX(language, 330)
        MenOptTempFahr.Text = res.Read_ResX(language, 331)

        btnMeltevo_auslesen.Text = res.Read_ResX(language, 334)
        Tabinfo.Text = res.Read_ResX(language, 348)
        MenuItem10.Text = res.Read_ResX(language, 349)
        MenuItem3.Text = res.Read_ResX(language, 350)
        MenuItem4.Text = res.Read_ResX(language, 353)
        dgprojDaten.CaptionText = res.Read_ResX(language, 348)

        status_Zeit.Text = res.Read_ResX(language, 190)
        MenuItem7.Text = res.Read_ResX(language, 484)
        frmspeicherort.Text = res.Read_ResX(language, 350)
        regMeltevo.Text = res.Read_ResX(language, 355)
        frmspeicherort.btnduchsuchen.Text = res.Read_ResX(language, 356)
        frmspeicherort.Button2.Text = res.Read_ResX(language, 357)

        'Anpassung des Menüstrip an die entsprechende Sprache
        MenuItem6.Text = res.Read_ResX(language, 537)

        grpanzeigeds.Text = res.Read_ResX(language, 360)
        radalle.Text = res.Read_ResX(language, 361)
        rad10.Text = res.Read_ResX(language, 364)
        rad5.Text = res.Read_ResX(language, 363)
        rad2.Text = res.Read_ResX(language, 362)
        btnproopen.Text = res.Read_ResX(language, 326)

        lblueberModuldatenbank.Text = res.Read_ResX(language, 410)
        Label22.Text = res.Read_ResX(language, 411)
        Label35.Text = res.Read_ResX(language, 412)
        Label41.Text = res.Read_ResX(language, 415)
        Label25.Text = res.Read_ResX(language, 508)
        Label42.Text = res.Read_ResX(language, 416)
        btnModulanzerweitert.Text = res.Read_ResX(language, 451)
        GrpQualitaet.Text = res.Read_ResX(language, 417)
        tabdb.Text = res.Read_ResX(language, 410)
        dbinverter.Text = res.Read_ResX(language, 490)
        ' The file-type prefix stays literal and only the word after it is localized, e.g. ".csv "
        ' followed by text 432.
        cbcsv.Text = ".csv " & res.Read_ResX(language, 432)
        cbxml.Text = ".xml " & res.Read_ResX(language, 432)

        grpanzeigeds.Text = res.Read_ResX(language, 360)

        btnnexteingabe.Text = res.Read_ResX(language, 498)
        btnnextmodul.Text = res.Read_ResX(language, 500)
        btnnextinverter.Text = res.Read_ResX(language, 501)
        btnprecalc.Text = res.Read_ResX(language, 500)
        btnpremodul.Text = res.Read_ResX(language, 539)
        btnpreinverter.Text = res.Read_ResX(language, 498)

        TabinsertDB.Text = res.Read_ResX(language, 491)
        btnInsertModul.Text = res.Read_ResX(language, 439)
        btnInsertInverter.Text = res.Read_ResX(language, 440)
        Label71.Text = res.Read_ResX(language, 411)
        Label1.Text = res.Read_ResX(language, 438)
        Label2.Text = res.Read_ResX(language, 438)

        btnvergleichDatei1.Text = res.Read_ResX(language, 442)
        rad100.Text = res.Read_ResX(language, 502)
        btnvergleichDatei2.Text = res.Read_ResX(language, 442)
        lblgele.Text = res.Read_ResX(language, 359)
        lblberech.Text = res.Read_ResX(language, 358)
        btnvergleich1zurück.Text = res.Read_ResX(language, 444)
        btnvergleich1vor.Text = res.Read_ResX(language, 443)
        btnvergleichzurück.Text = res.Read_ResX(language, 444)
        btnvergleich2vor.Text = res.Read_ResX(language, 443)

        tabvergleich.Text = res.Read_ResX(language, 441)
        lblprjdaten.Text = res.Read_ResX(language, 503)
        Label4.Text = res.Read_ResX(language, 504)
        Label5.Text = res.Read_ResX(language, 505)
        Label6.Text = res.Read_ResX(language, 506)
        lblinvhersteller.Text = res.Read_ResX(language, 507)
        grpsprache.Text = res.Read_ResX(language, 509)

        tabcalc.Text = res.Read_ResX(language, 510)
        Label24.Text = res.Read_ResX(language, 513)
        Label26.Text = res.Read_ResX(language, 513)
        Label22.Text = res.Read_ResX(language, 507)
        Label23.Text = res.Read_ResX(language, 507)
        Label38.Text = res.Read_ResX(language, 514)
        Label36.Text = res.Read_ResX(language, 514)
        Label35.Text = res.Read_ResX(language, 515)
        Label44.Text = res.Read_ResX(language, 517)
        grpInverterunknown.Text = res.Read_ResX(language, 518)
        Label71.Text = res.Read_ResX(language, 411)
        lblinvhersteller.Text = res.Read_ResX(language, 411)

        Label59.Text = res.Read_ResX(language, 520)
        Label65.Text = res.Read_ResX(language, 521)
        lblModuleff.Text = res.Read_ResX(language, 522)
        Label68.Text = res.Read_ResX(language, 523)
        lblinvNomPower.Text = res.Read_ResX(language, 523)
        Label63.Text = res.Read_ResX(language, 524)
        Label69.Text = res.Read_ResX(language, 525)
        Label66.Text = res.Read_ResX(language, 526)
        Label62.Text = res.Read_ResX(language, 527)
        lblinvname.Text = res.Read_ResX(language, 528)
        lblinvmppTo.Text = res.Read_ResX(language, 529)
        lblivMppFrom.Text = res.Read_ResX(language, 530)
        lblinvInputVoltage.Text = res.Read_ResX(language, 531)
        ' Text 532 is reused with a percentage suffix for the six efficiency labels, at 5, 10, 20,
        ' 30, 50 and 100 percent.
        lblinveff5.Text = res.Read_ResX(language, 532) & " 5 %"
        lblinveff10.Text = res.Read_ResX(language, 532) & " 10 %"
        lblinveff20.Text = res.Read_ResX(language, 532) & " 20 %"
        lblinveff30.Text = res.Read_ResX(language, 532) & " 30 %"
        lblinveff50.Text = res.Read_ResX(language, 532) & " 50 %"
        lblinveff100.Text = res.Read_ResX(language, 532) & " 100 %"

        menoptupdate.Text = res.Read_ResX(language, 578)

        ' EmptyDiagram runs after all captions have been set.
        Call EmptyDiagram()


    End Sub
    ''' <summary>
    ''' Close() raises FormClosed, whose handler frmPellaRix_FormClosed above may ask about saving
    ''' and then ends the process with End.
    ''' </summary>
    Private Sub btnBeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()

    End Sub

End Class
