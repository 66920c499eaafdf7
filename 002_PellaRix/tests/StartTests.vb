Imports System.Collections
Imports System.Globalization
Imports System.IO
Imports System.Resources
Imports System.Threading

''' <summary>
''' Der Start des Programms hinter der Lizenzprüfung: das Hauptfenster (die Standardinstanz, wie
''' My.MyApplication sie als MainForm nimmt) wird gezeigt, damit PellaRix_load läuft; danach sind
''' die Tabellen, die Listen und die Texte der Sprache geladen, die die Kultur vorgibt.
''' </summary>
<Collection("Hauptfenster")>
Public Class StartTests

    Private Shared ReadOnly Messwertspalten As String() = {"Nummer", "Zeit", "Ptot", "Tmes", "Tmod", "Pmpp", "Umpp", "Impp", "Eta", "Pmppv", "Ftmes", "Ftmod", "InvStatus", "InvPower"}
    Private Shared ReadOnly Ergebnisspalten As String() = {"Bezeichnung", "Gesamt", "Einheit1", "Durchschnitt", "Einheit2", "Maximum", "Einheit3"}

    ''' <summary>
    ''' Zeigt das Fenster unter der Kultur kultur (Startsprache liest sie); die Kultur des Threads
    ''' wird danach zurückgesetzt. Das Fenster wird nur verborgen: Schließen beendet den Prozess (End).
    ''' </summary>
    Private Shared Sub Starten(ByVal f As frmPellaRix, ByVal kultur As String)
        Dim vorher As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo(kultur)
        Try
            f.Show()
            Testumgebung.StartbildschirmAbwarten()
            Application.DoEvents()
        Finally
            f.Hide()
            Thread.CurrentThread.CurrentCulture = vorher
        End Try
    End Sub

    ''' <summary>Der Text key aus der Sprachdatei ressourcen\language.datei.resx neben dem Programm.</summary>
    Private Shared Function Sprachtext(ByVal datei As String, ByVal key As Integer) As String
        Dim pfad As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ressourcen", "language." & datei & ".resx")
        Using reader As New ResXResourceReader(pfad)
            For Each eintrag As DictionaryEntry In reader
                If CStr(eintrag.Key) = key.ToString(CultureInfo.InvariantCulture) Then Return CStr(eintrag.Value)
            Next
        End Using
        Return Nothing
    End Function

    Private Shared Sub SpaltenPruefen(ByVal tabelle As DataTable, ByVal spalten As String())
        Assert.NotNull(tabelle)
        For Each spalte As String In spalten
            Assert.True(tabelle.Columns.Contains(spalte), tabelle.TableName & " ohne Spalte " & spalte)
        Next
    End Sub

    Private Shared Function Eintraege(ByVal box As ComboBox) As List(Of String)
        Dim liste As New List(Of String)
        For Each eintrag As Object In box.Items
            liste.Add(CStr(eintrag))
        Next
        Return liste
    End Function

    <Fact>
    Public Sub HauptfensterStartetDeutschMitTabellenListenUndTexten()
        Testumgebung.Starten()
        Dim f As frmPellaRix = PellaRix.My.MyProject.Forms.frmPellaRix
        Starten(f, "de-DE")

        ' Tabellen mit den Spalten, die ihre Leser verwenden; die Gitter zeigen sie.
        SpaltenPruefen(f.table, Messwertspalten)
        SpaltenPruefen(f.smaltable, Messwertspalten)
        SpaltenPruefen(f.dtausschnitt, Messwertspalten)
        SpaltenPruefen(f.resultPartTable, Ergebnisspalten)
        SpaltenPruefen(f.resultAllTable, Ergebnisspalten)
        SpaltenPruefen(f.dtprojErgeb, {"Bezeichnung", "Value"})
        SpaltenPruefen(Module1.dtInverterAuswertung, {"Nummer", "Zeit", "Pmpp", "Umpp", "Pmppv", "InvStatus"})
        Assert.Same(f.smaltable.DefaultView, f.dgSmaltable2.DataSource)
        Assert.Same(f.resultAllTable.DefaultView, f.dgResultAllTable.DataSource)

        ' Hersteller aus kennlinienDB.xml: jeder mit Modulen bzw. Wechselrichtern, nach Namen.
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "kennlinienDB.xml"))
        Dim mitModulen As New List(Of String)
        Dim mitWechselrichtern As New List(Of String)
        For Each h As DataRow In ds.Tables("Hersteller").Select("", "Name")
            If ds.Tables("Module").Select("HerstellerNr = " & CStr(h("HerstellerNr"))).Length > 0 Then mitModulen.Add(CStr(h("Name")))
            If ds.Tables("Inverter").Select("HerstellerNr = " & CStr(h("HerstellerNr"))).Length > 0 Then mitWechselrichtern.Add(CStr(h("Name")))
        Next
        Assert.NotEmpty(mitModulen)
        Assert.NotEmpty(mitWechselrichtern)
        Assert.Equal(mitModulen, Eintraege(f.cbhersteller))
        Assert.Equal(mitWechselrichtern, Eintraege(f.cbinverterhersteller))

        ' Auswahllisten: die Zelltypen in der Reihenfolge der Codes 1-19, die Leistungen als Zahlen
        ' oder die offenen Grenzen, die die Suchroutinen abfragen.
        Assert.Equal(19, f.Cbartsuche.Items.Count)
        Assert.Equal({"mono", "poly", "a-Si (single)"}, Eintraege(f.Cbartsuche).GetRange(0, 3))
        Assert.Equal(Eintraege(f.Cbartsuche), Eintraege(f.cbModulCellType))
        Assert.Contains("> 1500", Eintraege(f.cbleistungsuche))
        Assert.Contains("> 1500", Eintraege(f.cbinvLeistung))
        Assert.Contains("<5", Eintraege(f.cbinvLeistung))
        For Each box As ComboBox In {f.cbleistungsuche, f.cbinvLeistung, f.cbisc, f.cbvoc, f.cbeingangsspannung}
            Assert.NotEmpty(box.Items)
            For Each eintrag As String In Eintraege(box)
                Dim zahl As Double
                Assert.True(eintrag = "> 1500" OrElse eintrag = "<5" OrElse Double.TryParse(eintrag, NumberStyles.Float, New CultureInfo("de-DE"), zahl), box.Name & ": " & eintrag)
            Next
        Next

        ' Texte aus der deutschen Sprachdatei.
        Assert.Equal("de", Module1.language)
        Assert.Equal(Sprachtext("de-DE", 5), f.btnBerechnung.Text)
        Assert.Equal(Sprachtext("de-DE", 93), f.ChcPtot.Text)
        Assert.Equal(Sprachtext("de-DE", 326), f.btnproopen.Text)
        Assert.Equal(Sprachtext("de-DE", 411), f.Label71.Text)

        ' "einen Tag vor" und "3 Tage mehr" liegen nebeneinander, nicht übereinander.
        Assert.False(f.btnFwd.Bounds.IntersectsWith(f.btnFfwd.Bounds))
        ' Auf 1600 x 900 beginnt "einen Tag vor" im Fenster.
        Dim groesse As System.Drawing.Size = f.Size
        f.menopt1600x900.PerformClick()
        Assert.InRange(f.btnFwd.Left, 0, f.ClientSize.Width - 1)
        ' Auf 1280 x 1080 liegen die Knöpfe vorwärts ganz im Fenster.
        f.menopt1280x1080.PerformClick()
        Assert.InRange(f.btnFwd.Right, 0, f.ClientSize.Width)
        Assert.InRange(f.btnFfwd.Right, 0, f.ClientSize.Width)
        f.menop1280x800.PerformClick()
        f.Size = groesse
    End Sub

    <Fact>
    Public Sub HauptfensterStartetEnglischUnterEnGb()
        Testumgebung.Starten()
        Dim f As New frmPellaRix()
        Dim vorher As String = Module1.language
        Try
            Starten(f, "en-GB")
            Assert.Equal("gb", Module1.language)
            Assert.Equal(Sprachtext("en-GB", 5), f.btnBerechnung.Text)
            Assert.Equal(Sprachtext("en-GB", 93), f.ChcPtot.Text)
            Assert.Equal(Sprachtext("en-GB", 326), f.btnproopen.Text)
            Assert.Equal(Sprachtext("en-GB", 411), f.Label71.Text)
            Assert.Equal(Sprachtext("en-GB", 360), f.grpanzeigeds.Text)
            Assert.NotEqual(Sprachtext("de-DE", 5), f.btnBerechnung.Text)
        Finally
            Module1.language = vorher
        End Try
    End Sub

    ''' <summary>
    ''' Die Logo-Leiste oben öffnet die Adresse des Herstellers im Öffner des Desktops, xdg-open: hier
    ''' eines vorn im PATH, das die Adresse, die es bekommt, in eine Datei schreibt. Ein Doppelklick
    ''' ebenso.
    ''' </summary>
    <Fact>
    Public Sub LogoLeisteOeffnetDieAdresseImOeffnerDesDesktops()
        Testumgebung.Starten()
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "pellarix-link-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(ordner)
        Dim adresse As String = Path.Combine(ordner, "adresse")
        File.WriteAllText(Path.Combine(ordner, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & adresse & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(ordner, "xdg-open")).WaitForExit()
        Dim pfad As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", ordner & ":" & pfad)
        Dim f As New frmPellaRix()
        Try
            For Each ereignis As String In {"OnClick", "OnDoubleClick"}
                File.Delete(adresse)
                GetType(Control).GetMethod(ereignis, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f.PictureBox1, {EventArgs.Empty})
                Dim bis As DateTime = DateTime.Now.AddSeconds(10)
                While Not File.Exists(adresse) AndAlso DateTime.Now < bis
                    Thread.Sleep(100)
                End While
                Thread.Sleep(200)
                Assert.Equal("http://www.pv-anbieter.example", File.ReadAllText(adresse).Trim())
            Next
        Finally
            Environment.SetEnvironmentVariable("PATH", pfad)
            f.Dispose()
        End Try
    End Sub
End Class
