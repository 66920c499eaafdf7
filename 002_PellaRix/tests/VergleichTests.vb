Imports System.IO
Imports SysaVo.ChartFX

<Collection("PellaRix-Hauptfenster")>
Public Class VergleichTests

    ''' <summary>Zeilen, die das Diagramm des ersten Vergleichs gerade zeigt.</summary>
    Private Shared Function Gezeigt(ByVal tabelle As DataTable) As List(Of DateTime)
        Dim l As New List(Of DateTime)
        For Each r As DataRowView In tabelle.DefaultView
            l.Add(CDate(r("Zeit")))
        Next
        Return l
    End Function

    ''' <summary>
    ''' Zwei Messdateien wie ein Benutzer verglichen: jede Seite zeigt ihren ersten Tag, die
    ''' Tagesknöpfe und die Tagesauswahl blättern jede Seite für sich.
    ''' </summary>
    <Fact>
    Public Sub ZweiDateienBlaetternTageweise()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim ordner As String = DialogBediener14.Arbeitsordner()
        Using b As New DialogBediener14()
            b.Datei(f.OpenFileDialog1, DialogBediener14.Messdatei("Vergleich1.sld", ordner))
            DialogBediener14.Klick(f, "btnvergleichDatei1_Click")
            b.Datei(f.OpenFileDialog1, DialogBediener14.Messdatei("Vergleich2.sld", ordner))
            DialogBediener14.Klick(f, "btnvergleichDatei2_Click")
            Assert.Empty(b.Meldungen)

            Assert.Equal(New Object() {"15.6.2025", "16.6.2025", "17.6.2025"}, f.cbvergleich1.Items.Cast(Of Object)().ToArray())
            Assert.Equal(New Object() {"15.6.2025", "16.6.2025", "17.6.2025"}, f.cbvergleich2.Items.Cast(Of Object)().ToArray())
            Assert.False(boolverglich1IstProjektDatei)

            ' Erster Tag: beide Seiten, Zeilen dieses Tages (die Grenzzeilen schließt der Filter aus).
            Dim tag1 As List(Of DateTime) = Gezeigt(dtvergleich1)
            Assert.True(tag1.Count > 100)
            Assert.True(tag1.TrueForAll(Function(z) z.Date = New Date(2025, 6, 15)))
            Assert.True(Gezeigt(dtvergleich2).TrueForAll(Function(z) z.Date = New Date(2025, 6, 15)))
            Assert.Same(dtvergleich1.DefaultView, f.chartVergleich1.DataSource)
            Assert.Contains("15.06.2025", f.chartVergleich1.Titles(0).Text)
            ' Ein Kästchen umschalten zeichnet die Messdateien wieder als Messdateien.
            f.cbVergleich1Ptot.Checked = Not f.cbVergleich1Ptot.Checked
            f.cbVergleich2Ptot.Checked = Not f.cbVergleich2Ptot.Checked
            Assert.Same(dtvergleich1.DefaultView, f.chartVergleich1.DataSource)
            Assert.Same(dtvergleich2.DefaultView, f.chartVergleich2.DataSource)

            ' Vor auf der ersten Seite: nur sie zeigt den 16.
            DialogBediener14.Klick(f, "btnvergleich1vor_Click")
            Dim tag2 As List(Of DateTime) = Gezeigt(dtvergleich1)
            Assert.True(tag2.Count > 200)
            Assert.True(tag2.TrueForAll(Function(z) z.Date = New Date(2025, 6, 16)))
            Assert.Contains("16.06.2025", f.chartVergleich1.Titles(0).Text)
            Assert.True(Gezeigt(dtvergleich2).TrueForAll(Function(z) z.Date = New Date(2025, 6, 15)))

            ' Zweite Seite: Auswahl des dritten Tages, dann zurück auf den zweiten.
            f.cbvergleich2.SelectedIndex = 2
            Assert.True(Gezeigt(dtvergleich2).TrueForAll(Function(z) z.Date = New Date(2025, 6, 17)))
            DialogBediener14.Klick(f, "btnvergleichzurück_Click")
            Assert.True(Gezeigt(dtvergleich2).TrueForAll(Function(z) z.Date = New Date(2025, 6, 16)))
            Assert.Contains("16.06.2025", f.chartVergleich2.Titles(0).Text)

            ' Zurück auf der ersten Seite: wieder der erste Tag.
            DialogBediener14.Klick(f, "btnvergleich1zurück_Click")
            Assert.Equal(tag1, Gezeigt(dtvergleich1))
            Assert.Empty(b.Meldungen)
        End Using
    End Sub

    ''' <summary>
    ''' Nach dem Blättern neu geladen, öffnet jede Seite auf dem ersten Tag ihrer Datei, und nur
    ''' mit ihr.
    ''' </summary>
    <Fact>
    Public Sub NachDemBlaetternGeladenOeffnetDenErstenTag()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim ordner As String = DialogBediener14.Arbeitsordner()
        Dim datei1 As String = DialogBediener14.Messdatei("Vergleich1.sld", ordner)
        Dim datei2 As String = DialogBediener14.Messdatei("Vergleich2.sld", ordner)
        Using b As New DialogBediener14()
            For Each blaettern As Boolean In {True, False}
                b.Datei(f.OpenFileDialog1, datei1)
                DialogBediener14.Klick(f, "btnvergleichDatei1_Click")
                b.Datei(f.OpenFileDialog1, datei2)
                DialogBediener14.Klick(f, "btnvergleichDatei2_Click")
                If blaettern Then
                    DialogBediener14.Klick(f, "btnvergleich1vor_Click")
                    DialogBediener14.Klick(f, "btnvergleich2vor_Click")
                End If
            Next
            ' Eine Datei nur in den zweiten Vergleich geladen ersetzt die dort gezeigte.
            Dim zeilen2 As Integer = dtvergleich2.Rows.Count
            DialogBediener14.Klick(f, "btnvergleich2vor_Click")
            b.Datei(f.OpenFileDialog1, datei2)
            DialogBediener14.Klick(f, "btnvergleichDatei2_Click")
            Assert.Equal(zeilen2, dtvergleich2.Rows.Count)
            Assert.Equal(New Object() {"15.6.2025", "16.6.2025", "17.6.2025"}, f.cbvergleich2.Items.Cast(Of Object)().ToArray())
            For Each tabelle As DataTable In {dtvergleich1, dtvergleich2}
                Assert.True(Gezeigt(tabelle).Count > 100)
                Assert.True(Gezeigt(tabelle).TrueForAll(Function(z) z.Date = New Date(2025, 6, 15)))
            Next
            Assert.Empty(b.Meldungen)
        End Using
    End Sub

    ''' <summary>Die Messdatei Vergleich1.sld, das Modul SW 235P und der Wechselrichter IV 3000, wie für ein Projekt gewählt.</summary>
    Private Shared Sub AnlageWaehlen(ByVal f As frmPellaRix, ByVal ordner As String)
        f.strDateiname = DialogBediener14.Messdatei("Vergleich1.sld", ordner)
        Dim db As New datenbank()
        db.NameSuchen("SW 235P")
        Dim inv As New inverterdb()
        inv.invnamesuchen("IV 3000")
    End Sub

    ''' <summary>
    ''' Ein Projekt als erster Vergleich: Pmpp, I und U sind berechnet, die Kästchen zeigen und
    ''' verbergen die Größen im Diagramm.
    ''' </summary>
    <Fact>
    Public Sub ProjektImVergleichKaestchenZeigenUndVerbergen()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim ordner As String = DialogBediener14.Arbeitsordner()
        Using b As New DialogBediener14()
            AnlageWaehlen(f, ordner)
            ' Wie die Wahl eines Moduls in dgvdb: ein Modul in einem String.
            intmodulanzahl = 1
            intAnzModulString = 1
            intAnzString = 1
            boolerweitereModule = False
            f.dateiProjekt = Path.Combine(ordner, "anlage.prj")
            f.ProjektSpeichern()
            ' Wie nach einem Neustart: die Modulanzahl kommt aus dem Projekt.
            intmodulanzahl = 0

            b.Datei(f.OpenFileDialog1, f.dateiProjekt)
            DialogBediener14.Klick(f, "btnvergleichDatei1_Click")
            Assert.Empty(b.Meldungen)
            Assert.True(boolverglich1IstProjektDatei)
            Assert.Same(dtVergleich1Berechnung.DefaultView, f.chartVergleich1.DataSource)
            Dim mittag As DataRowView = dtVergleich1Berechnung.DefaultView(70)
            Assert.True(CDbl(mittag("Pmpp")) > 0 AndAlso CDbl(mittag("I")) > 0 AndAlso CDbl(mittag("U")) > 0)

            ' Ohne Wahl zeigt das Diagramm Ptot und Tmes.
            Assert.Equal(DataType.Value, f.chartVergleich1.DataType(2))
            Assert.Equal(DataType.Value, f.chartVergleich1.DataType(3))
            Assert.Equal(DataType.NotUsed, f.chartVergleich1.DataType(4))

            f.cbVergleich1Pmpp.Checked = True
            Assert.Equal(DataType.Value, f.chartVergleich1.DataType(4))
            f.cbVergleich2Ptot.Checked = False
            f.cbVergleich1tmes.Checked = False
            Assert.Equal(DataType.NotUsed, f.chartVergleich1.DataType(3))
            Assert.Equal(DataType.Value, f.chartVergleich1.DataType(2))
            ' Der Titel nennt die Größen dieses Diagramms, nicht die des zweiten Vergleichs.
            Assert.StartsWith(res.Read_ResX(language, 55) & " Leistung ", f.chartVergleich1.Titles(0).Text)
            Assert.Empty(b.Meldungen)
        End Using
    End Sub

    ''' <summary>
    ''' Ein Projekt als zweiter Vergleich bringt seine Verluste in die Felder der Auswertung, und
    ''' die Auswertung rechnet mit ihnen.
    ''' </summary>
    <Fact>
    Public Sub ProjektImZweitenVergleichBringtSeineVerluste()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim ordner As String = DialogBediener14.Arbeitsordner()
        Using b As New DialogBediener14()
            AnlageWaehlen(f, ordner)
            Dim felder As NumericUpDown() = {f.tboVerlust1, f.tboVerlust2, f.tboVerlust4, f.tboVerlust5, f.tboVerlust6}
            Dim verluste As Decimal() = {2D, 3D, 0.5D, 1D, 1.25D}
            For i As Integer = 0 To 4
                felder(i).Value = verluste(i)
            Next
            f.dateiProjekt = Path.Combine(ordner, "anlage.prj")
            f.ProjektSpeichern()
            For Each feld As NumericUpDown In felder
                feld.Value = 0D
            Next

            b.Datei(f.OpenFileDialog1, f.strDateiname)
            DialogBediener14.Klick(f, "btnvergleichDatei1_Click")
            b.Datei(f.OpenFileDialog1, f.dateiProjekt)
            DialogBediener14.Klick(f, "btnvergleichDatei2_Click")
            Assert.Empty(b.Meldungen)
            Assert.Equal(verluste, felder.Select(Function(feld) feld.Value).ToArray())
            Assert.Equal(100 - 7.75, f.WRVerl, 6)
        End Using
    End Sub
End Class
