Imports Microsoft.Win32

<Collection("Hauptfenster")>
Public Class ZeitregistrierungTests
    Private Const Schluessel As String = "Software\PellaRix2"

    Private Shared Function Hauptfenster() As frmPellaRix
        Testumgebung.Starten()
        Return New frmPellaRix()
    End Function

    Private Shared Sub UhrsatzSchreiben(ByVal name As String, ByVal zeit As DateTime)
        Dim oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(Schluessel)
        oKey.SetValue(name, zeit.Ticks.ToString(Globalization.CultureInfo.InvariantCulture))
        oKey.Close()
    End Sub

    ''' <summary>
    ''' Legt einen freigeschalteten Gerätewert an, wie Reg_frm.Codesetzer ihn speichert: unter
    ''' Values die Gerätenummer als Name, der 12-stellige Code als Inhalt.
    ''' </summary>
    Private Shared Sub FreigabeSchreiben(ByVal geraet As String, ByVal code As String)
        Dim oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(Schluessel & "\Values")
        oKey.SetValue(geraet, code)
        oKey.Close()
    End Sub

    Private Shared Sub FreigabeLoeschen(ByVal geraet As String)
        Dim oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(Schluessel & "\Values")
        oKey.DeleteValue(geraet, False)
        oKey.Close()
    End Sub

    Private Shared Sub UhrsatzLoeschen(ByVal name As String)
        Dim oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(Schluessel)
        oKey.DeleteValue(name, False)
        oKey.Close()
    End Sub

    <Fact>
    Public Sub ErsteBenutzungUndRichtigeUhrBestehen()
        Dim f As frmPellaRix = Hauptfenster()
        UhrsatzLoeschen("Uhr")
        Assert.True(f.ZeitPruefer2())
        Assert.True(f.ZeitPruefer2())
    End Sub

    <Fact>
    Public Sub ZurueckgestellteUhrFaelltDurch()
        Dim f As frmPellaRix = Hauptfenster()
        GetType(frmPellaRix).GetField("MacNo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, "120042")
        UhrsatzSchreiben("Uhr_120042", DateTime.UtcNow.AddDays(3))
        Try
            Assert.False(f.ZeitPruefer1(False))
        Finally
            UhrsatzLoeschen("Uhr_120042")
        End Try
    End Sub

    ''' <summary>
    ''' Ein Gerät, das nicht freigeschaltet ist, wird abgewiesen, wenn seit der ersten Benutzung
    ''' mehr als der Auswertezeitraum (30 Tage) vergangen ist: über den globalen Satz mit Meldung
    ''' 317, über den Satz der Gerätenummer mit 318/319; ein neuer Satz lädt.
    ''' </summary>
    <Fact>
    Public Sub AbgelaufenerAuswertezeitraumWeistDasLadenAb()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim sld As String = DialogBediener14.Messdatei("Vergleich1.sld", DialogBediener14.Arbeitsordner())
        Using b As New DialogBediener14()
            Dim laden = Function() As String
                            f.einlesenOK = False
                            b.Meldungen.Clear()
                            b.Datei(f.NeuDlg, sld)
                            DialogBediener14.Klick(f, "btnMesswerte_einlesen_Click")
                            DialogBediener14.Warten(Function() Not f.tmrStartLaden.Enabled AndAlso (f.einlesenOK OrElse b.Meldungen.Count > 0))
                            Return String.Join(" | ", b.Meldungen)
                        End Function
            UhrsatzSchreiben("BeginnUhr", DateTime.UtcNow.AddDays(-31))
            Assert.StartsWith(res.Read_ResX(language, 317) & vbLf & res.Read_ResX(language, 297), laden())
            Assert.False(f.einlesenOK)

            UhrsatzSchreiben("BeginnUhr", DateTime.UtcNow.AddDays(-29))
            UhrsatzSchreiben("BeginnUhr_120042", DateTime.UtcNow.AddDays(-31))
            Assert.StartsWith(res.Read_ResX(language, 318) & " 120042 " & res.Read_ResX(language, 319), laden())
            Assert.False(f.einlesenOK)

            UhrsatzLoeschen("BeginnUhr_120042")
            Assert.Equal("", laden())
            Assert.True(f.einlesenOK)
        End Using
    End Sub

    <Fact>
    Public Sub FreigeschaltetesGeraetBestehtCodefrageAnderesNicht()
        Dim f As frmPellaRix = Hauptfenster()
        FreigabeSchreiben("120077", "AbCdEfGhIjKl")
        Try
            Assert.True(f.codefrage("120077"))
            Assert.False(f.codefrage("120078"))
        Finally
            FreigabeLoeschen("120077")
        End Try
        Assert.False(f.codefrage("120077"))
    End Sub
End Class
