Imports System.IO
Imports System.Reflection

<Collection("PellaRix-Hauptfenster")>
Public Class ProjektTests

    ''' <summary>
    ''' Die Auswertung wie ein Benutzer sie einstellt: Messdatei, Modul, Inverter, Verluste,
    ''' Kennlinie mit 2 Strings zu 5 Modulen, freie Aufstellung.
    ''' </summary>
    Private Shared Sub Einstellen(ByVal f As frmPellaRix)
        Dim db As New datenbank()
        db.NameSuchen("SW 235P")
        Dim inv As New inverterdb()
        inv.invnamesuchen("IV 3000")
        f.tboVerlust1.Value = 2.5D
        f.tboVerlust2.Value = 1D
        f.tboVerlust4.Value = 0.5D
        f.tboVerlust5.Value = 3D
        f.tboVerlust6.Value = 1.25D
        strdyneta = "B;30;90;10;5;2"
        intAnzModulString = 5
        intAnzString = 2
        intmodulanzahl = 10
        f.radAUFfrei.Checked = True
        f.frmwr.wrUsing = False
    End Sub

    ''' <summary>Alles anders als bei Einstellen, wie nach einem Neustart mit anderer Arbeit.</summary>
    Private Shared Sub Verstellen(ByVal f As frmPellaRix)
        Dim db As New datenbank()
        db.NameSuchen("SW 180M")
        Dim inv As New inverterdb()
        inv.invnamesuchen("IV 1700")
        f.tboVerlust1.Value = 0D
        f.tboVerlust2.Value = 0D
        f.tboVerlust4.Value = 0D
        f.tboVerlust5.Value = 0D
        f.tboVerlust6.Value = 0D
        strdyneta = "1;1;1"
        intAnzModulString = 1
        intAnzString = 1
        intmodulanzahl = 1
        f.radAuf3cmneu.Checked = True
        f.intAufstellung = 0
        ' Wie nach einem Neustart: die Kennlinie hat ihre 200 leeren Stufen.
        ReDim dbldyneta(199)
        f.table.Rows.Clear()
        f.strDateiname = ""
        f.einlesenOK = False
    End Sub

    <Fact>
    Public Sub ProjektWirdAngelegtUndGeoeffnet()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim ordner As String = DialogBediener14.Arbeitsordner()
        Using b As New DialogBediener14()
            Dim sld As String = DialogBediener14.Messdatei("Vergleich1.sld", ordner)
            b.Einlesen(f, sld)
            Einstellen(f)
            ' Wie ein Benutzer: Register Wechselrichter, "Übernehmen" in eta_frm (Kennlinie und
            ' Anordnung), berechnen.
            f.Register.SelectedIndex = 3
            Dim eta As New eta_frm()
            eta.Show()
            eta.Button1.PerformClick()
            DialogBediener14.Klick(f, "btnBerechnung_Click_1")
            Dim pmpp As Double = CDbl(f.table.Rows(75)("Pmpp"))
            Assert.True(pmpp > 1000)

            ' "Projekt öffnen" mit einem neuen Namen legt das Projekt an.
            Dim prj As String = Path.Combine(ordner, "anlage.prj")
            b.Datei(f.OpenProjekt, prj)
            DialogBediener14.Klick(f, "btnproopen_Click")
            Assert.True(File.Exists(prj))

            Verstellen(f)
            ' Wie ein Benutzer im Register Berechnung einen Verlust eintippt.
            f.tboVerlust2.Text = "3"

            ' Und öffnet es wieder; berechnet wie vor dem Speichern.
            b.Datei(f.OpenProjekt, prj)
            DialogBediener14.Klick(f, "btnproopen_Click")
            Assert.True(DialogBediener14.Warten(Function() f.einlesenOK AndAlso Not f.tmrStartLaden.Enabled), String.Join(" | ", b.Meldungen))

            Assert.Equal(sld, f.strDateiname)
            Assert.Equal(660, f.table.Rows.Count)
            Assert.Equal("SW 235P", modulname)
            Assert.Equal(29.6 * 5, dblmodulUmpp, 6)
            Assert.Equal("IV 3000", strInvNAme)
            Assert.Equal(2.5D, f.tboVerlust1.Value)
            Assert.Equal(1D, f.tboVerlust2.Value)
            Assert.Equal(0.5D, f.tboVerlust4.Value)
            Assert.Equal(3D, f.tboVerlust5.Value)
            Assert.Equal(1.25D, f.tboVerlust6.Value)
            Assert.Equal(100 - 2.5 - 1 - 0.5 - 3 - 1.25, f.WRVerl, 6)
            Assert.Equal("B;30;90;10;5;2", strdyneta)
            Assert.Equal(10, intmodulanzahl)
            Assert.True(boolerweitereModule)
            Assert.True(f.radAUFfrei.Checked)
            Assert.Equal(-0.08, f.intAufstellung)
            Assert.Equal(prj, f.dateiProjekt)
            DialogBediener14.Klick(f, "btnBerechnung_Click_1")
            Assert.Equal(pmpp, CDbl(f.table.Rows(75)("Pmpp")), 6)
            Assert.Empty(b.Meldungen)
        End Using
    End Sub

    ''' <summary>
    ''' Nach einem Neustart, ein Modul nur per Doppelklick gewählt und gleich berechnet (ohne das
    ''' Register Wechselrichter): es rechnet die Beispielkennlinie. Die dann in "Modulkennlinie und
    ''' Anordnung" übernommene Kennlinie "hoch" rechnet in allen Stufen, auch nachdem das Register
    ''' Wechselrichter gezeigt wurde.
    ''' </summary>
    <Fact>
    Public Sub UebernommeneKennlinieWirdGerechnet()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim ordner As String = DialogBediener14.Arbeitsordner()
        ReDim dbldyneta(199)
        Using b As New DialogBediener14()
            b.Einlesen(f, DialogBediener14.Messdatei("Vergleich1.sld", ordner))
            f.Register.SelectedIndex = 2
            f.cbhersteller.SelectedItem = "Sonnwerk"
            f.dgvdb.CurrentCell = f.dgvdb.Rows(0).Cells(0)
            GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.dgvdb, New Object() {New DataGridViewCellEventArgs(0, 0)})
            DialogBediener14.Klick(f, "btnBerechnung_Click_1")
            Dim z As DataRow = f.table.Rows(75)
            Assert.NotEqual(0, CDbl(z("Eta")))
            Assert.Equal(dbldyneta(CInt((z("Ptot") - 5) / 5)), CDbl(z("Eta")), 3)
            DialogBediener14.Klick(f, "btnModulanzerweitert_Click")
            Dim eta As eta_frm = PellaRix.My.MyProject.Forms.eta_frm
            Dim kennlinie As DataTable = CType(eta.dgEtak.DataSource, DataView).Table
            eta.TabControl1.SelectedIndex = 1
            eta.TabControl2.SelectedIndex = 0
            eta.RB_high.Checked = True
            eta.btnCloseEta.PerformClick()
            f.Register.SelectedIndex = 3
            DialogBediener14.Klick(f, "btnBerechnung_Click_1")
            ' 15.06.2025 13:30 (Zeile 75): volle Sonne, Stufe (Ptot - 5) / 5 der Kennlinie.
            z = f.table.Rows(75)
            Assert.Equal(CDbl(kennlinie.Rows(CInt((z("Ptot") - 5) / 5))(0)) * 100 / dblmoduleta, CDbl(z("Eta")), 3)
        End Using
    End Sub

    ''' <summary>
    ''' Eine Datei, die keine Kennlinie ist, in "Kennlinie laden" von eta_frm: ein Modul in einem
    ''' String, das Programm läuft weiter.
    ''' </summary>
    <Fact>
    Public Sub KeineKennlinieLaesstDasProgrammLaufen()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim ordner As String = DialogBediener14.Arbeitsordner()
        Using b As New DialogBediener14()
            Einstellen(f)
            Dim eta As New eta_frm()
            eta.Show()
            b.Datei(eta.openKennliniedlg, DialogBediener14.Messdatei("Vergleich1.sld", ordner))
            DialogBediener14.Klick(eta, "btnKennlinie_laden_Click")
            Assert.Equal(1D, eta.NumericMn.Value)
            Assert.Equal(1D, eta.NumericSn.Value)
            ' Eine leere Datei ebenso.
            File.WriteAllText(Path.Combine(ordner, "leer.mkl"), "")
            b.Datei(eta.openKennliniedlg, Path.Combine(ordner, "leer.mkl"))
            DialogBediener14.Klick(eta, "btnKennlinie_laden_Click")
            Assert.Equal(1D, eta.NumericMn.Value)
            ' Ein Name ohne Datei wird gemeldet.
            b.Datei(eta.openKennliniedlg, Path.Combine(ordner, "fehlt.mkl"))
            DialogBediener14.Klick(eta, "btnKennlinie_laden_Click")
            Assert.Equal("laden fehlgeschlagen", eta.lbl_save.Text)
            eta.Close()
        End Using
    End Sub

    ''' <summary>
    ''' "Kennlinie speichern" über eine längere Kennliniendatei: danach steht nur die neue darin.
    ''' </summary>
    <Fact>
    Public Sub KennlinieSpeichernUeberEineLaengereDatei()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim datei As String = Path.Combine(DialogBediener14.Arbeitsordner(), "lang.mkl")
        File.WriteAllText(datei, "B;50;60;40;10;10;" & New String("9"c, 40))
        Using b As New DialogBediener14()
            Einstellen(f)
            Dim eta As New eta_frm()
            eta.Show()
            b.Datei(eta.SaveKennlinieDlg, datei)
            eta.SaveKennlinieDlg.OverwritePrompt = False ' Monos Frage käme im Zeitgeber des Bedieners
            DialogBediener14.Klick(eta, "btnKennlinie_Speichern_Click")
            Assert.Equal(6, File.ReadAllText(datei).Split(";"c).Length)
            eta.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Eine Vorgabekennlinie (Zeile 2 der Tabelle in eta_frm) kommt als Vorgabe zurück, nicht als
    ''' benutzerdefinierte; ohne Messdatei wird nichts eingelesen.
    ''' </summary>
    <Fact>
    Public Sub VorgabekennlinieKommtAlsVorgabeZurueck()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim ordner As String = DialogBediener14.Arbeitsordner()
        Using b As New DialogBediener14()
            Einstellen(f)
            f.strDateiname = ""
            strdyneta = "2;4;3"
            intAnzModulString = 4
            intAnzString = 3
            intmodulanzahl = 12
            f.dateiProjekt = Path.Combine(ordner, "vorgabe.prj")
            f.ProjektSpeichern()
            Verstellen(f)
            f.Projekt_erstellen(Path.Combine(ordner, "vorgabe.prj"))
            Assert.Equal("2;4;3", strdyneta)
            Assert.Equal(12, intmodulanzahl)
            Assert.False(f.tmrStartLaden.Enabled)
            Assert.Empty(b.Meldungen)
        End Using
    End Sub

    ''' <summary>
    ''' Die Leser beider Vergleiche lesen das gespeicherte Projekt: Messdatei, Modul und Inverter,
    ''' der erste auch Verluste und Kennlinie, der zweite Modulanzahl und Aufstellung; Pmpp, I und
    ''' U werden berechnet.
    ''' </summary>
    <Fact>
    Public Sub BeideVergleicheLesenDasProjekt()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim ordner As String = DialogBediener14.Arbeitsordner()
        Using b As New DialogBediener14()
            Dim sld As String = DialogBediener14.Messdatei("Vergleich1.sld", ordner)
            b.Einlesen(f, sld)
            Einstellen(f)
            f.dateiProjekt = Path.Combine(ordner, "anlage.prj")
            f.ProjektSpeichern()
            Verstellen(f)

            b.Datei(f.OpenFileDialog1, Path.Combine(ordner, "anlage.prj"))
            DialogBediener14.Klick(f, "btnvergleichDatei1_Click")

            Assert.Equal(sld, f.strDateiname)
            Assert.Equal("SW 235P", modulname)
            Assert.Equal("IV 3000", strInvNAme)
            Assert.Equal(1.25D, f.tboVerlust6.Value)
            Assert.Equal("B;30;90;10;5;2", strdyneta)
            Assert.Equal(3, f.cbvergleich1.Items.Count)
            Assert.Equal(dtvergleich1.Rows.Count, dtVergleich1Berechnung.Rows.Count)
            ' 15.06.2025 13:30 (Zeile 75): volle Sonne
            Dim mittag As DataRow = dtVergleich1Berechnung.Rows(75)
            Assert.Equal(New DateTime(2025, 6, 15, 13, 30, 0), CDate(mittag("Zeit")))
            Assert.True(CDbl(mittag("Pmpp")) > 0)
            Assert.True(CDbl(mittag("U")) > 0)
            Assert.True(CDbl(mittag("I")) > 0)
            Assert.Equal(CDbl(mittag("U")) * CDbl(mittag("I")), CDbl(mittag("Pmpp")), 6)

            ' Der zweite Vergleich wie btnvergleichDatei2_Click mit einer .prj (sein Dateidialog
            ' zeigt nur .sld; Monos Dialog nimmt beim zweiten Öffnen den getippten Namen nicht immer an).
            Verstellen(f)
            boolverglich2IstProjektDatei = True
            f.Vergleich2prjladen(Path.Combine(ordner, "anlage.prj"))
            Assert.Equal(sld, f.strDateiname)
            Assert.Equal("SW 235P", modulname)
            Assert.Equal("IV 3000", strInvNAme)
            Assert.Equal(10, intmodulanzahl)
            Assert.True(f.radAUFfrei.Checked)
            Assert.Equal(dtvergleich2.Rows.Count, dtVergleich2Berechnung.Rows.Count)
            Assert.True(CDbl(dtVergleich2Berechnung.Rows(75)("Pmpp")) > 0)
            Assert.Empty(b.Meldungen)
        End Using
    End Sub
End Class
