Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Auswertung einer Messung: Messdatei laden (leseDatei), Modulwerte und Wechselrichter
''' berechnen (berechnenTabelle), benutzerdefinierte Wechselrichterkennlinie (WR_frm), Seiten
''' nach Zeitraum (Blaettern, smalAnalyse) und die Größen des Diagramms (checkboxcheck).
''' Messung_2Tage.sld: 10.06.2026 06:00 bis 12.06.2026 05:54, 480 Werte im 6-Minuten-Takt.
''' </summary>
<Collection("PellaRix Auswertung")>
Public Class AuswertungTests
    Implements IDisposable

    Private ReadOnly kulturVorher As CultureInfo

    Public Sub New()
        ' Die Messgeräte schreiben ihre Dateien in der deutschen Schreibweise ("23,4").
        kulturVorher = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Testumgebung.Starten()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = kulturVorher
    End Sub

    Private Shared Function Messdatei() As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Messung_2Tage.sld")
    End Function

    ''' <summary>
    ''' Eine Messdatei ab 01.05.2026 00:00 mit dem Kopf von Messung_2Tage.sld, ihrem Ende, Takt und
    ''' diesen Wertezeilen, in einer neuen Datei im Temp-Ordner.
    ''' </summary>
    Private Shared Function DateiAbErstemMai(ByVal ende As String, ByVal intervall As Integer, ByVal werte As IEnumerable(Of String)) As String
        Dim datei As String = Path.Combine(Path.GetTempPath(), "mai_" & Guid.NewGuid().ToString("N") & ".sld")
        Dim zeilen As New List(Of String)(File.ReadAllLines(Messdatei()).Take(24))
        zeilen(8) = "Datum" & vbTab & "01.05.2026"
        zeilen(9) = "Zeit" & vbTab & "00:00"
        zeilen(12) = "Datum" & vbTab & ende.Substring(0, 10)
        zeilen(13) = "Zeit" & vbTab & ende.Substring(11)
        zeilen(15) = "Intervall" & vbTab & intervall
        zeilen.AddRange(werte)
        File.WriteAllLines(datei, zeilen)
        Return datei
    End Function

    ''' <summary>
    ''' Das Hauptfenster mit den Tabellen, die sein Load anlegt (ohne es zu zeigen).
    ''' </summary>
    Private Shared Function Hauptfenster() As frmPellaRix
        Dim f As New frmPellaRix()
        f.erstelleTabelle()
        f.erstellesmaltable()
        f.erstelleresultParttable()
        f.erstelleresultAlltable()
        f.erstelleProjektErgebnisse()
        dterstellen()
        ' Der Schlüssel der Texte, wie read_Language ihn für die deutsche Kultur setzt.
        language = "de"
        Return f
    End Function

    Private Shared Function Geladen() As frmPellaRix
        Dim f As frmPellaRix = Hauptfenster()
        f.leseDatei(Messdatei())
        Return f
    End Function

    Private Shared Function Aufruf(ByVal f As frmPellaRix, ByVal name As String, ByVal ParamArray argumente() As Object) As Object
        Return GetType(frmPellaRix).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(f, argumente)
    End Function

    ''' <summary>
    ''' Ein Modul, ein Wechselrichter und eine Wirkungsgradtabelle, wie die Register Moduldatenbank,
    ''' Wechselrichter und eta_frm sie setzen; dbldyneta(i) = 80 + i / 10 (%).
    ''' </summary>
    Private Shared Sub AnlageEinstellen(ByVal f As frmPellaRix)
        boolSolarmodulgewählt = True
        boolInvertergewählt = True
        intmodulanzahl = 20
        dblmodulUmpp = 300
        dblmodulImpp = 8
        dblmodulTkU = -0.4
        dblmodulTkI = 0.05
        dblmodullength = 1650
        dblmodulwidth = 1000
        dblInvNomPower = 5
        dblInvEff5 = 90 : dblInvEff10 = 92 : dblInvEff20 = 94 : dblInvEff30 = 95 : dblInvEff50 = 96 : dblInvEff100 = 95
        ReDim dbldyneta(199)
        For i As Integer = 0 To 199
            dbldyneta(i) = 80 + i / 10
        Next
        f.intAufstellung = 0.08
        f.WRVerl = 90
    End Sub

    <Fact>
    Public Sub MessdateiLaden()
        Dim f As frmPellaRix = Geladen()
        Assert.Equal(New DateTime(2026, 6, 10, 6, 0, 0), f.startZeit)
        Assert.Equal(New DateTime(2026, 6, 12), f.endedat)
        Assert.Equal(6L, f.intervall)
        ' Nullzeile und 480 Messwerte; die Zeit jeder Zeile ist Start + (Nummer - 1) * 6 Minuten.
        Assert.Equal(481, f.table.Rows.Count)
        Assert.Equal(New DateTime(2026, 6, 10, 6, 0, 0), f.table.Rows(1)("Zeit"))
        Assert.Equal(New DateTime(2026, 6, 10, 6, 6, 0), f.table.Rows(2)("Zeit"))
        Assert.Equal(New DateTime(2026, 6, 12, 5, 54, 0), f.table.Rows(480)("Zeit"))
        Assert.Equal(11.3, f.table.Rows(1)("Tmes"))
        Assert.Equal(69.0, f.table.Rows(1)("Ptot"))
        ' Tageswechsel: 11.06. 00:00 ist Zeile 181, 12.06. 00:00 Zeile 421.
        Assert.Equal(2L, f.dayCounter)
        Assert.Equal(181L, f.tagesbedingung(0))
        Assert.Equal(421L, f.tagesbedingung(1))

        Dim info As New Dictionary(Of String, String)
        For Each zeile As DataRow In f.dtprojErgeb.Rows
            info(CStr(zeile("Bezeichnung"))) = CStr(zeile("Value"))
        Next
        Assert.Equal("480", info(res.Read_ResX(language, 352)))
        Assert.Equal(res.Read_ResX(language, 205), info(res.Read_ResX(language, 351)))
        Assert.Equal("121234", info(res.Read_ResX(language, 196)))
        Assert.Equal("Version 3.4", info("Firmware"))
        Assert.Equal(Format(New DateTime(2026, 6, 12, 5, 54, 0), res.Read_ResX(language, 208)), info(res.Read_ResX(language, 207)))
    End Sub

    ''' <summary>
    ''' Die Tabelle der Messwerte (Register Messwerte, noch nicht gezeigt) zeigt nach dem Laden ihre
    ''' Zeilen: ohne Handle wirft Monos DataGrid, wenn sich die Position seiner Liste ändert, und
    ''' baut seine Zeilen nie auf.
    ''' </summary>
    <Fact>
    Public Sub MesswertetabelleZeigtNachDemLadenIhreZeilen()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        f.leseDatei(Messdatei())
        Application.DoEvents()
        Assert.True(f.smaltable.DefaultView.Count > 0)
        Assert.True(f.dgSmaltable2.VisibleRowCount > 0)
        ' Die Spalte "Eta [%]" nach Impp zeigt Eta.
        Assert.Equal(f.smaltable.DefaultView(0)("Eta"), f.dgSmaltable2(0, 8))
    End Sub

    <Fact>
    Public Sub KaputterKopfWirdMitMeldungAbgewiesen()
        Dim datei As String = Path.Combine(Path.GetTempPath(), "kaputt_" & Guid.NewGuid().ToString("N") & ".sld")
        Dim zeilen() As String = File.ReadAllLines(Messdatei())
        ' Die Zeile "Intervall" ohne Wert.
        zeilen(15) = "Intervall"
        File.WriteAllLines(datei, zeilen)
        Try
            Dim f As frmPellaRix = Hauptfenster()
            Using meldungen As New Meldungsfaenger
                f.leseDatei(datei)
                Assert.Equal(1, meldungen.Texte.Count)
                Assert.StartsWith(res.Read_ResX(language, 210), meldungen.Texte(0))
            End Using
            Assert.Equal(0, f.table.Rows.Count)
        Finally
            File.Delete(datei)
        End Try
    End Sub

    ''' <summary>
    ''' Eine Messung ab 00:00: Zeile 1 ist keine Tagesgrenze, die erste Seite zeigt den ersten Tag.
    ''' </summary>
    <Fact>
    Public Sub MessungAbMitternachtZeigtDenErstenTag()
        Dim datei As String = Path.Combine(Path.GetTempPath(), "mitternacht_" & Guid.NewGuid().ToString("N") & ".sld")
        Dim zeilen() As String = File.ReadAllLines(Messdatei())
        zeilen(9) = "Zeit" & vbTab & "00:00"
        zeilen(12) = "Datum" & vbTab & "11.06.2026"
        zeilen(13) = "Zeit" & vbTab & "23:54"
        File.WriteAllLines(datei, zeilen)
        Try
            Dim f As frmPellaRix = Hauptfenster()
            f.leseDatei(datei)
            Assert.Equal(1L, f.dayCounter)
            Assert.Equal(241L, f.tagesbedingung(0))
            Assert.Equal(240, f.smaltable.DefaultView.Count)
            Assert.Equal(New DateTime(2026, 6, 10, 0, 0, 0), f.smaltable.DefaultView(0)("Zeit"))
        Finally
            File.Delete(datei)
        End Try
    End Sub

    ''' <summary>
    ''' Zwei Zeilen von Hand gerechnet (Aufstellung frei hinterlüftet 0.08, Verluste 10 %):
    ''' Tmod = (Tmes + 100) * (1 + 0.08 * Ptot / 1000) - 100,
    ''' eta = dbldyneta((Ptot - 5) / 5), Umpp = eta / 100 * 300 + (-0.4 / 100 * 300) * (Tmes - 25),
    ''' Impp = 8 * Ptot / 1000 + (0.05 / 100 * 8) * (Tmes - 25), Pmpp = Umpp * Impp,
    ''' Pmppv = 0.9 * Pmpp.
    ''' </summary>
    <Fact>
    Public Sub BerechnungNachDenFormeln()
        Dim f As frmPellaRix = Geladen()
        AnlageEinstellen(f)
        Assert.True(CBool(Aufruf(f, "berechnenTabelle")))

        ' Zeile 1: Ptot 69, Tmes 11,3. Tmod = 111,3 * 1,00552 - 100 = 11,914376;
        ' Index (69 - 5) / 5 = 12,8 -> 13, eta = 81,3; Umpp = 243,9 - 1,2 * (-13,7) = 260,34;
        ' Impp = 0,552 + 0,004 * (-13,7) = 0,4972; Pmpp = 129,441048.
        Dim z1 As DataRow = f.table.Rows(1)
        Assert.Equal(11.914376, CDbl(z1("Tmod")), 6)
        Assert.Equal(81.3, CDbl(z1("Eta")), 3)
        Assert.Equal(260.34, CDbl(z1("Umpp")), 6)
        Assert.Equal(0.4972, CDbl(z1("Impp")), 6)
        Assert.Equal(129.441048, CDbl(z1("Pmpp")), 6)
        Assert.Equal(116.5, CDbl(z1("Pmppv")), 2)

        ' Zeile 80 (10.06. 13:54): Ptot 826, Tmes 23,9. Tmod = 123,9 * 1,06608 - 100 = 32,087312;
        ' Index 164,2 -> 164, eta = 96,4; Umpp = 289,2 - 1,2 * (-1,1) = 290,52;
        ' Impp = 6,608 + 0,004 * (-1,1) = 6,6036; Pmpp = 1918,477872.
        Dim z80 As DataRow = f.table.Rows(80)
        Assert.Equal(826.0, CDbl(z80("Ptot")))
        Assert.Equal(23.9, CDbl(z80("Tmes")))
        Assert.Equal(32.087312, CDbl(z80("Tmod")), 6)
        Assert.Equal(96.4, CDbl(z80("Eta")), 3)
        Assert.Equal(290.52, CDbl(z80("Umpp")), 6)
        Assert.Equal(6.6036, CDbl(z80("Impp")), 6)
        Assert.Equal(1918.477872, CDbl(z80("Pmpp")), 6)
        Assert.Equal(1726.63, CDbl(z80("Pmppv")), 2)

        ' Ergebnistabelle: Summen mal 6 Minuten (/ 10), Mittel über die Zeilen mit Einstrahlung.
        Dim summePmpp, maxPmpp As Double
        Dim hell As Integer
        For i As Integer = 1 To 480
            Dim z As DataRow = f.table.Rows(i)
            summePmpp += z("Pmpp")
            maxPmpp = Math.Max(maxPmpp, z("Pmpp"))
            If z("Ptot") <> 0 Then hell += 1
        Next
        Dim pmppZeile As DataRow = f.resultAllTable.Rows(1)
        Assert.Equal(res.Read_ResX(language, 278), pmppZeile("Bezeichnung"))
        Assert.Equal(Format(summePmpp / 10, "n"), pmppZeile("Gesamt"))
        Assert.Equal(Format(summePmpp / hell, "n"), pmppZeile("Durchschnitt"))
        Assert.Equal(Format(maxPmpp, "n"), pmppZeile("Maximum"))

        ' Im Stundentakt mitteln auch Pmppv und Verlust nur über die Zeilen mit Einstrahlung.
        Dim datei As String = Path.Combine(Path.GetTempPath(), "stunden_" & Guid.NewGuid().ToString("N") & ".sld")
        Dim zeilen() As String = File.ReadAllLines(Messdatei())
        zeilen(12) = "Datum" & vbTab & "30.06.2026"
        zeilen(13) = "Zeit" & vbTab & "05:00"
        zeilen(15) = "Intervall" & vbTab & "60"
        File.WriteAllLines(datei, zeilen)
        Try
            Dim g As frmPellaRix = Hauptfenster()
            g.leseDatei(datei)
            AnlageEinstellen(g)
            Assert.True(CBool(Aufruf(g, "berechnenTabelle")))
            Dim summeV As Double
            summePmpp = 0
            For i As Integer = 1 To 480
                summePmpp += g.table.Rows(i)("Pmpp")
                summeV += g.table.Rows(i)("Pmppv")
            Next
            Assert.Equal(Format(summeV / hell, "n"), g.resultAllTable.Rows(5)("Durchschnitt"))
            Assert.Equal(Format((summePmpp - summeV) / hell, "n"), g.resultAllTable.Rows(6)("Durchschnitt"))
        Finally
            File.Delete(datei)
        End Try
    End Sub

    ''' <summary>
    ''' Die Koeffizienten lassen die Kennlinie durch alle fünf Punkte gehen: im Abschnitt bis
    ''' intWRok gilt intWRnk * (1 + cc * Log(P / intWRok)), am unteren Ende des Abschnitts ergibt
    ''' sich der Wirkungsgrad des Punktes davor.
    ''' </summary>
    <Fact>
    Public Sub WechselrichterkennlinieGehtDurchIhrePunkte()
        Dim datei As String = Path.Combine(Path.GetTempPath(), "wr_" & Guid.NewGuid().ToString("N") & ".wrk")
        File.WriteAllText(datei, "W;Test;5000;100;600;100;80;500;90;1000;94;2500;95;5000;93")
        Try
            Dim wr As New WR_frm()
            wr.Kennlinieladen(datei)
            Assert.True(wr.kennlinieOkWr)
            Assert.Equal("100", wr.tboWRUmin.Text)
            Dim o() As Double = {wr.intWRo2, wr.intWRo3, wr.intWRo4, wr.intWRo5, wr.intWRo6}
            Dim n() As Double = {wr.intWRn2, wr.intWRn3, wr.intWRn4, wr.intWRn5, wr.intWRn6}
            Dim cc() As Double = {wr.cc2, wr.cc3, wr.cc4, wr.cc5}
            Assert.Equal(New Double() {100, 500, 1000, 2500, 5000}, o)
            For k As Integer = 0 To 3
                Assert.Equal(n(k), n(k + 1) * (1 + cc(k) * Math.Log(o(k) / o(k + 1))), 9)
            Next
            ' Der erste Abschnitt (bis intWRo2) verlängert den zweiten: dieselbe Steigung im Log.
            Assert.Equal(n(1), n(0) * (1 + wr.cc1 * Math.Log(o(1) / o(0))), 9)
        Finally
            File.Delete(datei)
        End Try
    End Sub

    <Fact>
    Public Sub WechselrichterkennlinieAendertPmppv()
        Dim datei As String = Path.Combine(Path.GetTempPath(), "wr_" & Guid.NewGuid().ToString("N") & ".wrk")
        File.WriteAllText(datei, "W;Test;5000;100;600;100;80;500;90;1000;94;2500;95;5000;93")
        Try
            Dim f As frmPellaRix = Geladen()
            AnlageEinstellen(f)
            f.frmwr.Kennlinieladen(datei)
            f.frmwr.wrUsing = True
            Assert.True(CBool(Aufruf(f, "berechnenTabelle")))
            ' Zeile 80: Pmpp 1918,477872 liegt im Abschnitt bis 2500 W (intWRn5 = 95, cc4).
            Dim z80 As DataRow = f.table.Rows(80)
            Dim erwartet As Double = 0.9 * 1918.477872 * 95 * (1 + f.frmwr.cc4 * Math.Log(1918.477872 / 2500)) / 100
            Assert.Equal(Math.Round(erwartet, 2), CDbl(z80("Pmppv")), 2)
            Assert.NotEqual(1726.63, CDbl(z80("Pmppv")))
        Finally
            File.Delete(datei)
        End Try
    End Sub

    ''' <summary>
    ''' Jeder Verlust, mit dem Pfeil um eine Stufe (0,01 %) erhöht, gilt sofort.
    ''' </summary>
    <Fact>
    Public Sub VerlusteMitDenPfeilenGeltenSofort()
        Dim f As frmPellaRix = Hauptfenster()
        For Each feld As NumericUpDown In {f.tboVerlust1, f.tboVerlust2, f.tboVerlust4, f.tboVerlust5, f.tboVerlust6}
            feld.UpButton()
        Next
        Assert.Equal(99.95, f.WRVerl, 6)
    End Sub

    ''' <summary>
    ''' Der Tag 11.06. ist eine Seite (Zeilen 181 bis 420); seine Zusammenfassung steht in
    ''' resultPartTable. Vorwärts blättern zeigt den 12.06.
    ''' </summary>
    <Fact>
    Public Sub TagesseiteUndIhreAuswertung()
        Dim f As frmPellaRix = Geladen()
        f.pageCounter = 1
        Aufruf(f, "Blaettern")
        Dim sicht As DataView = f.smaltable.DefaultView
        Assert.Equal(240, sicht.Count)
        Assert.Equal(New DateTime(2026, 6, 11, 0, 0, 0), sicht(0)("Zeit"))
        Assert.Equal(New DateTime(2026, 6, 11, 23, 54, 0), sicht(239)("Zeit"))

        Dim summe, maximum As Double
        Dim hell As Integer
        For i As Integer = 181 To 420
            Dim p As Double = f.table.Rows(i)("Ptot")
            summe += p
            maximum = Math.Max(maximum, p)
            If p <> 0 Then hell += 1
        Next
        Dim einstrahlung As DataRow = f.resultPartTable.Rows(0)
        Assert.Equal(res.Read_ResX(language, 264), einstrahlung("Bezeichnung"))
        Assert.Equal(Format(summe / 10, "n"), einstrahlung("Gesamt"))
        Assert.Equal(Format(summe / hell, "n"), einstrahlung("Durchschnitt"))
        Assert.Equal(Format(maximum, "n"), einstrahlung("Maximum"))
        ' Vor der Berechnung nur Einstrahlung und Umgebungstemperatur.
        Assert.Equal(2, f.resultPartTable.Rows.Count)

        f.cbanzeigetag.Checked = True
        Using meldungen As New Meldungsfaenger
            Aufruf(f, "btnFwd_Click", f, EventArgs.Empty)
            ' Der letzte Tag ist erreicht.
            Assert.Equal(New String() {res.Read_ResX(language, 178)}, meldungen.Texte.ToArray())
        End Using
        Assert.Equal(New DateTime(2026, 6, 12, 0, 0, 0), f.smaltable.DefaultView(0)("Zeit"))
    End Sub

    ''' <summary>
    ''' Im Minuten- und im Zehnsekundentakt zeigen Woche und Tag alle Zeilen ihrer Tage, ab 00:00:
    ''' 9 Tage ab 01.05.2026 00:00, die Seite ab dem zweiten Tag.
    ''' </summary>
    <Fact>
    Public Sub WocheUndTagZeigenAlleZeilenImMinutenUndSekundentakt()
        For Each intervall As Integer In {1, 10}
            Dim proTag As Integer = If(intervall = 1, 1440, 8640)
            Dim datei As String = DateiAbErstemMai("09.05.2026 23:59", intervall, Enumerable.Repeat(vbTab & "100" & vbTab & "20", 9 * proTag))
            Try
                Dim f As frmPellaRix = Hauptfenster()
                f.leseDatei(datei)
                Assert.Equal(8L, f.dayCounter)
                f.cbanzegewoche.Checked = True
                For Each seite As String In {"Blaettern7", "Blaettern"}
                    f.pageCounter = 1
                    Aufruf(f, seite)
                    Assert.Equal(If(seite = "Blaettern7", 7, 1) * proTag, f.smaltable.DefaultView.Count)
                    Assert.Equal(New DateTime(2026, 5, 2), f.smaltable.DefaultView(0)("Zeit"))
                Next
            Finally
                File.Delete(datei)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Eine Woche ab Mitternacht (7 Tage im 6-Minuten-Takt, also nur 6 Tagesgrenzen) zeigt in der
    ''' Wochenansicht alle ihre Zeilen.
    ''' </summary>
    <Fact>
    Public Sub EineWocheAbMitternachtZeigtAlleSiebenTage()
        Dim datei As String = DateiAbErstemMai("07.05.2026 23:54", 6, Enumerable.Repeat(vbTab & "100" & vbTab & "20", 7 * 240))
        Dim f As frmPellaRix = Hauptfenster()
        f.leseDatei(datei)
        Assert.Equal(6L, f.dayCounter)
        Assert.True(f.cbanzegewoche.Enabled)
        f.cbanzegewoche.Checked = True
        Assert.Equal(1680, f.smaltable.DefaultView.Count)
        File.Delete(datei)
    End Sub

    ''' <summary>
    ''' Woche, Monat und gesamter Zeitraum zeigen und summieren dieselben Tage, die ihr Titel nennt:
    ''' 40 Tage ab 01.05.2026 00:00, am Tag d (ab 0) überall Ptot = 10 * (d + 1), also 240 * (d + 1)
    ''' Wh/m².
    ''' </summary>
    <Fact>
    Public Sub SeitenNachZeitraumNennenZeigenUndSummierenDieselbenTage()
        Dim datei As String = DateiAbErstemMai("09.06.2026 23:54", 6, Enumerable.Range(0, 40).SelectMany(Function(d) Enumerable.Repeat(vbTab & (10 * (d + 1)) & vbTab & "20", 240)))
        Try
            Dim f As frmPellaRix = Hauptfenster()
            f.leseDatei(datei)
            Assert.Equal(39L, f.dayCounter)
            Dim seite = Sub(ansicht As MenuItem, blaettern As String, seitenzaehler As Integer, titel As String, erster As Integer, letzter As Integer)
                            For Each m As MenuItem In {f.menAnzTag, f.menAnzWoche, f.menAnzMonat, f.menAnzgesZeit}
                                m.Checked = m Is ansicht
                            Next
                            f.pageCounter = seitenzaehler
                            If blaettern = "Blaetternall" Then
                                Aufruf(f, blaettern, 100)
                            ElseIf blaettern.StartsWith("btn") Then
                                Aufruf(f, blaettern, f, EventArgs.Empty)
                            Else
                                Aufruf(f, blaettern)
                            End If
                            Assert.StartsWith(titel, f.dgSmaltable2.CaptionText.Trim())
                            Dim sicht As DataView = f.smaltable.DefaultView
                            Assert.Equal(New Date(2026, 5, 1).AddDays(erster), CDate(sicht(0)("Zeit")).Date)
                            Assert.Equal(New Date(2026, 5, 1).AddDays(letzter), CDate(sicht(sicht.Count - 1)("Zeit")).Date)
                            Assert.Equal(Format(240 * Enumerable.Range(erster + 1, letzter - erster + 1).Sum(), "n"), f.resultPartTable.Rows(0)("Gesamt"))
                        End Sub
            ' Vorwärts bis zum Ende: die Seite mit der Meldung hält den letzten Tag, die Woche ab
            ' 26.05. (+7) erst 02.06. - 08.06. ohne Meldung, dann die letzten sieben Tage, der
            ' Monat ab 01.05. (+30) die letzten 31.
            Using meldungen As New Meldungsfaenger
                seite(f.menAnzWoche, "btnFfwd_Click_1", 25, "02.06.2026 - 08.06.2026", 32, 38)
                seite(f.menAnzWoche, "btnFfwd_Click_1", 32, "03.06.2026 - 09.06.2026", 33, 39)
                seite(f.menAnzMonat, "btnFfwd_Click_1", 0, "10.05.2026 - 09.06.2026", 9, 39)
                Assert.Equal({res.Read_ResX(language, 178), res.Read_ResX(language, 178)}, meldungen.Texte.ToArray())
            End Using
            ' Der erste Monat.
            seite(f.menAnzMonat, "Blaettern31", 0, "01.05.2026 - 31.05.2026", 0, 30)
            ' Danach der gesamte Zeitraum.
            seite(f.menAnzgesZeit, "Blaetternall", 8, "01.05.2026 -", 0, 39)
        Finally
            File.Delete(datei)
        End Try
    End Sub

    <Fact>
    Public Sub ErsteZweiAngekreuzteGroessenAufDieAchsen()
        Dim f As New frmPellaRix()
        f.ChcTmod.Checked = True
        f.ChcPtot.Checked = True
        f.ChcUmpp.Checked = True
        f.checkboxcheck()
        f.checkcolor()
        Assert.Equal("ChcPtot", f.chc1String)
        Assert.Equal("ChcTmod", f.chcStringa)
        Assert.Equal(System.Drawing.Color.Green, f.ChcPtot.ForeColor)
        Assert.Equal(System.Drawing.Color.Blue, f.ChcTmod.ForeColor)
        Assert.Equal(System.Drawing.Color.Black, f.ChcUmpp.ForeColor)
    End Sub

    ''' <summary>
    ''' °F zeigt Ptot und Tmod mit Tmod in Fahrenheit, die Achse reicht über die Werte; °C wieder
    ''' in Celsius. Zeile 80: Tmod 32,087312 °C = 89,7571616 °F.
    ''' </summary>
    <Fact>
    Public Sub FahrenheitZeigtDieTemperaturInFahrenheit()
        Dim f As frmPellaRix = Geladen()
        AnlageEinstellen(f)
        Assert.True(CBool(Aufruf(f, "berechnenTabelle")))
        f.pageCounter = 0
        Aufruf(f, "Blaettern")
        f.ChcPtot.Checked = True
        f.ChcTmod.Checked = True
        f.checkboxcheck()

        f.MenOptTempFahr.PerformClick()
        Dim werte As SysaVo.ChartFX.Base.IDataArrayEx = f.ChartImpp.abp.Values
        Assert.Equal(80, f.smaltable.DefaultView(79)("Nummer"))
        Assert.Equal(826.0, werte(0, 79))
        Assert.Equal(89.7571616, werte(1, 79), 6)
        Dim hoechste As Double = 0
        For k As Integer = 0 To f.smaltable.DefaultView.Count - 1
            hoechste = Math.Max(hoechste, werte(1, k))
        Next
        Assert.InRange(hoechste, f.ChartImpp.AxisY2.Min, f.ChartImpp.AxisY2.Max)

        f.menOptTempCels.PerformClick()
        Assert.Equal(32.087312, f.ChartImpp.abp.Values(1, 79), 6)
        ' Tmod hat in °C seinen eigenen Titel und seine eigene Achse.
        Assert.Equal(res.Read_ResX(language, 269), f.ChartImpp.Titles(0).Text)
        Assert.Equal(f.tmodMax + 8, f.ChartImpp.AxisY2.Max)
    End Sub
End Class

''' <summary>
''' Fängt die Meldungen (MessageBox) des Programms ab, solange er besteht: merkt sich ihren Text
''' und schließt sie mit ihrem ersten Knopf.
''' </summary>
Friend Class Meldungsfaenger
    Implements IDisposable

    Friend ReadOnly Texte As New List(Of String)
    Private laeuft As Boolean = True
    Private ReadOnly gesehen As New List(Of Form)
    Private ReadOnly t As Thread

    Friend Sub New()
        t = New Thread(AddressOf Beobachten)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Beobachten()
        Do While laeuft
            Thread.Sleep(100)
            Dim formen(-1) As Form
            Try
                ReDim formen(Application.OpenForms.Count - 1)
                CType(Application.OpenForms, ICollection).CopyTo(formen, 0)
            Catch
                Continue Do
            End Try
            For Each f As Form In formen
                If f Is Nothing OrElse gesehen.Contains(f) OrElse Not f.GetType().Name.Contains("MessageBox") OrElse Not f.IsHandleCreated Then Continue For
                gesehen.Add(f)
                Dim box As Form = f
                box.BeginInvoke(New MethodInvoker(Sub()
                                                      Dim feld As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                                      SyncLock Texte
                                                          Texte.Add(If(feld Is Nothing, box.Text, CStr(feld.GetValue(box))))
                                                      End SyncLock
                                                      For Each c As Control In box.Controls
                                                          If TypeOf c Is Button Then
                                                              CType(c, Button).PerformClick()
                                                              Exit For
                                                          End If
                                                      Next
                                                  End Sub))
            Next
        Loop
    End Sub

    ''' <summary>
    ''' Wartet das Ende des Beobachters ab: sonst fängt er noch die Meldung des nächsten Tests.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        laeuft = False
        t.Join()
    End Sub
End Class
