Imports System.Linq
Imports System.Reflection

''' <summary>
''' Modul- und Wechselrichterdatenbank (kennlinienDB.xml, wie ausgeliefert): die Suchen der
''' Klassen datenbank und inverterdb, die Auswahl über die Suchfelder und das Einfügen neuer
''' Module und Wechselrichter auf dem Register "Datenbank ergänzen".
''' </summary>
<Collection("PellaRix Auswertung")>
Public Class DatenbankTests

    Private Shared Function Hauptfenster() As frmPellaRix
        Testumgebung.Starten()
        Dim f As New frmPellaRix()
        dterstellen()
        ' Der Schlüssel der Texte, wie read_Language ihn für die deutsche Kultur setzt.
        language = "de"
        Return f
    End Function

    Private Shared Function Namen(ByVal tabelle As DataTable) As String()
        Dim liste As New List(Of String)
        For Each zeile As DataRow In tabelle.Rows
            liste.Add(CStr(zeile("Name")))
        Next
        Return liste.ToArray()
    End Function

    Private Shared Sub Handler(ByVal f As frmPellaRix, ByVal name As String)
        GetType(frmPellaRix).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {f, EventArgs.Empty})
    End Sub

    ''' <summary>Doppelklick auf den ersten Treffer der Modulsuche.</summary>
    Private Shared Sub ErstesModulWaehlen(ByVal f As frmPellaRix)
        f.dgvdb.DataSource = dtmodul
        f.dgvdb.BindingContext = New BindingContext()
        f.dgvdb.CreateControl()
        f.dgvdb.CurrentCell = f.dgvdb.Rows(0).Cells(0)
        GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.dgvdb, New Object() {New DataGridViewCellEventArgs(0, 0)})
    End Sub

    <Fact>
    Public Sub ModulsuchenFindenDieAusgeliefertenModule()
        Hauptfenster()
        Dim db As New datenbank
        db.modulesuchen("Sonnwerk")
        Assert.Equal(New String() {"SW 180M", "SW 235P", "SW 250M"}, Namen(dtmodul))
        db.artsuche(2)
        Assert.Equal(New String() {"AS 215P", "HS-230P", "SW 235P"}, Namen(dtmodul))
        For Each zeile As DataRow In dtmodul.Rows
            Assert.Equal("poly", zeile("Type"))
        Next
        db.leistungssuche(225, 275)
        Assert.Equal(New String() {"AS 240H", "HS-230P", "HS-260M", "SW 235P", "SW 250M"}, Namen(dtmodul))
        db.Kurzsuche(7, 9)
        Assert.Equal(New String() {"AS 215P", "HS-230P", "HS-260M", "HS-290M72", "SW 235P", "SW 250M"}, Namen(dtmodul))
        db.leersuche(70, 90)
        Assert.Equal(New String() {"NL-CdTe 80", "NL-T 120"}, Namen(dtmodul))
        db.modulesuchen("gibt es nicht")
        Assert.Empty(Namen(dtmodul))
    End Sub

    <Fact>
    Public Sub WechselrichtersuchenFindenDieAusgeliefertenGeraete()
        Hauptfenster()
        Dim db As New inverterdb
        db.Invertersuchen("Wandlerwerk")
        Assert.Equal(New String() {"WW 2500", "WW 4200", "WW 8000TL", "WW Zentral 100", "WW Zentral 1500", "WW Zentral 250"}, Namen(dtinverter))
        db.invleistungssuche(4, 6)
        Assert.Equal(New String() {"HS-INV 6.0", "IV 5000", "WW 4200"}, Namen(dtinverter))
        db.InvEingangsSpannungSuchen(540, 660)
        Assert.Equal(New String() {"HS-INV 3.6", "HS-INV 6.0", "IV 5000", "WW 2500", "WW 4200"}, Namen(dtinverter))
    End Sub

    ''' <summary>
    ''' Die Suchfelder des Registers Wechselrichter nacheinander: die Liste zeigt jeden Treffer.
    ''' </summary>
    <Fact>
    Public Sub WechselrichterlisteZeigtJedeSucheGanz()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        f.Register.SelectedIndex = 3
        f.cbinverterhersteller.SelectedItem = "Wandlerwerk"
        f.cbinvLeistung.SelectedItem = "<5"
        Assert.Equal(New String() {"HS-INV 3.6", "HS-INV 6.0", "IV 1700", "IV 3000", "IV 5000", "WW 2500", "WW 4200"}, Gezeigt(f.dgvinverter))
        f.cbinvLeistung.SelectedItem = "10"
        Assert.Equal(New String() {"IV 10000TL"}, Gezeigt(f.dgvinverter))
    End Sub

    Private Shared Function Gezeigt(ByVal g As DataGridView) As String()
        Dim liste As New List(Of String)
        For Each zeile As DataGridViewRow In g.Rows
            If Not zeile.IsNewRow Then liste.Add(CStr(zeile.Cells("Name").Value))
        Next
        Return liste.ToArray()
    End Function

    ''' <summary>
    ''' Die Suche nach Zellart über ihr Auswahlfeld und der Doppelklick in der Trefferliste: das
    ''' Modul steht in der Auswahl und in den Werten, mit denen berechnet wird.
    ''' </summary>
    <Fact>
    Public Sub ZellartSuchenUndModulPerDoppelklickWaehlen()
        Dim f As frmPellaRix = Hauptfenster()
        f.Cbartsuche.SelectedItem = "HIT"
        Assert.Equal(New String() {"AS 240H"}, Namen(dtmodul))
        ErstesModulWaehlen(f)

        Assert.Equal(New String() {"AS 240H"}, Namen(dtauswahl))
        Assert.True(boolSolarmodulgewählt)
        Assert.Equal("AS 240H", modulname)
        Assert.Equal(43.7, dblmodulUmpp)
        Assert.Equal(5.51, dblmodulImpp)
        Assert.Equal(5.85, dblmodulisc)
        Assert.Equal(240.0, dblmodulPmpp)
    End Sub

    ''' <summary>
    ''' "Auswahl löschen" auf den Registern Moduldatenbank und Wechselrichter: danach meldet das
    ''' Programm wie ohne Auswahl, dass kein Modul und kein Wechselrichter gewählt ist, und rechnet
    ''' nach "weiter" nicht mit dem gelöschten Modul.
    ''' </summary>
    <Fact>
    Public Sub NachAuswahlLoeschenWieOhneAuswahl()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Using b As New DialogBediener14()
            b.Einlesen(f, DialogBediener14.Messdatei("Vergleich1.sld", DialogBediener14.Arbeitsordner()))
            f.Register.SelectedIndex = 2
            f.Cbartsuche.SelectedItem = "HIT"
            Doppelklick(f.dgvdb)
            Handler(f, "btnModulClear_Click")
            f.Register.SelectedIndex = 3
            f.cbinverterhersteller.SelectedItem = "Wandlerwerk"
            Doppelklick(f.dgvinverter)
            Handler(f, "btninvClear_Click")
            Handler(f, "btnModulanzerweitert_Click")
            Handler(f, "btnBerechnung_Click_1")
            Assert.Equal(New String() {res.Read_ResX(language, 574), res.Read_ResX(language, 544), res.Read_ResX(language, 546)}, b.Meldungen.Take(3))
            ' 15.06.2025 13:30 (Zeile 75): volle Sonne, ohne Modul keine Leistung
            Assert.Equal(0, CDbl(f.table.Rows(75)("Pmpp")))
        End Using
    End Sub

    Private Shared Sub Doppelklick(ByVal g As DataGridView)
        g.CurrentCell = g.Rows(0).Cells(0)
        GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, New Object() {New DataGridViewCellEventArgs(0, 0)})
    End Sub

    ''' <summary>
    ''' Modulkennlinie und Anordnung (eta_frm) und das Fenster des Messgeräts (SLMRead, auf 1200×635
    ''' gesetzt) behalten ihre entworfene Größe: sie passen auf einen 1280×1024-Schirm, ihre Knöpfe
    ''' liegen in ihnen (Monos Schrift für Microsoft Sans Serif, README: Fonts).
    ''' </summary>
    <Fact>
    Public Sub ModulanordnungUndGeraetefensterPassenAufDenSchirm()
        Dim f As frmPellaRix = Hauptfenster()
        f.Cbartsuche.SelectedItem = "HIT"
        ErstesModulWaehlen(f)
        PellaRix.My.MyProject.Forms.eta_frm.language = language
        Handler(f, "btnModulanzerweitert_Click")
        Handler(f, "btnMeltevo_auslesen_Click")
        Dim eta As eta_frm = PellaRix.My.MyProject.Forms.eta_frm
        Dim geraet As SLMRead = PellaRix.My.MyProject.Forms.SLMRead
        Try
            Assert.InRange(eta.Width, 0, 1280)
            Assert.InRange(geraet.Width, 0, 1280)
            For Each c As Control In {eta.btnCloseEta, eta.btnCancelEta}
                Assert.True(Innen(eta, c), c.Name)
            Next
            For Each c As Control In {geraet.btnbeenden, geraet.rb1h, geraet.rbamorph, geraet.rbdatenlogger}
                Assert.True(Innen(geraet, c), c.Name)
            Next
        Finally
            eta.Close()
            geraet.Close()
        End Try
    End Sub

    ''' <summary>Liegt c ganz im Fenster f (seine Lage über die Rahmen, in denen es steht)?</summary>
    Private Shared Function Innen(ByVal f As Form, ByVal c As Control) As Boolean
        Dim lage As Drawing.Rectangle = c.Bounds
        Dim rahmen As Control = c.Parent
        While rahmen IsNot f
            lage.Offset(rahmen.Location)
            rahmen = rahmen.Parent
        End While
        Return f.ClientRectangle.Contains(lage)
    End Function

    ''' <summary>
    ''' Ein neues Modul (Zellart DSC) und ein neuer Wechselrichter werden gespeichert und von einer
    ''' neu gelesenen Datenbank gefunden; das Isc des Moduls ist das eingegebene.
    ''' </summary>
    <Fact>
    Public Sub NeuesModulUndNeuerWechselrichterNachNeustartGefunden()
        Dim f As frmPellaRix = Hauptfenster()
        Dim kennung As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        Using meldungen As New Meldungsfaenger
            f.txtModulManufacturer.Text = "Testwerk " & kennung
            f.txtModulName.Text = "TW " & kennung
            f.cbModulCellType.SelectedItem = "DSC"
            f.numinsertModulnompower.Value = 100
            f.numinsertModulvmpp.Value = 17
            f.numinsertModulimpp.Value = 5
            f.numinsertModulisc.Value = 6
            f.numinsertModulvoc.Value = 21
            Handler(f, "btnInsertModul_Click_1")

            f.txtinvhersteller.Text = "Testwerk " & kennung
            f.txtinvname.Text = "TW-INV " & kennung
            f.numinvnomPower.Value = 3
            f.numInvMppfrom.Value = 150
            f.numInvMppto.Value = 450
            f.numInvInputV.Value = 500
            Handler(f, "btnInsertInverter_Click")

            Assert.Equal(New String() {res.Read_ResX(language, 439), res.Read_ResX(language, 440)}, meldungen.Texte.ToArray())
        End Using

        Dim db As New datenbank
        db.NameSuchen("TW " & kennung)
        Assert.Equal(1, dtauswahl.Rows.Count)
        Assert.Equal("DSC", dtauswahl.Rows(0)("Type"))
        Assert.Equal(5.0, dtauswahl.Rows(0)("Impp"))
        Assert.Equal(6.0, dtauswahl.Rows(0)("Isc"))
        db.artsuche(16)
        Assert.Contains("TW " & kennung, Namen(dtmodul))

        Dim invdb As New inverterdb
        invdb.Invertersuchen("Testwerk " & kennung)
        Assert.Equal(New String() {"TW-INV " & kennung}, Namen(dtinverter))
        Assert.Equal(3.0, dtinverter.Rows(0)("Nominal_Power"))
    End Sub

    <Fact>
    Public Sub ModulOhneNamenWirdMitMeldungAbgelehnt()
        Dim f As frmPellaRix = Hauptfenster()
        Dim anzahl As Integer = datenbank.DBladen().Tables("Module").Rows.Count
        Using meldungen As New Meldungsfaenger
            f.txtModulManufacturer.Text = "Sonnwerk"
            f.txtModulName.Text = ""
            f.cbModulCellType.SelectedItem = "mono"
            Handler(f, "btnInsertModul_Click_1")
            Assert.Equal(New String() {res.Read_ResX(language, 476)}, meldungen.Texte.ToArray())
        End Using
        Assert.Equal(anzahl, datenbank.DBladen().Tables("Module").Rows.Count)
    End Sub
End Class
