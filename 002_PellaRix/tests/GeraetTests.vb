Imports System.IO
Imports System.Reflection

''' <summary>
''' Das Messgerät: Auslesen über USB (Stand-in der HID-Brücke, libSLABHIDtoUART.so neben den
''' Tests), Auswerten der Zeilen, Einstellen; die serielle Schnittstelle über den Stand-in
''' stubs/serialdevice (braucht root und LD_PRELOAD=…/stubs/serialdevice/libptymodem.so).
''' Meldungsfenster des Programms werden von <see cref="Meldungen"/> geschlossen und gesammelt.
''' </summary>
Public Class GeraetTests

    ' Aufgezeichnet vom Stand-in (ring.txt: 6 Werte, 6 min, Ringspeicher, 2 Werte vor dem #T), so
    ' wie ReadLine der seriellen Schnittstelle sie liefert (mit CR am Ende).
    Private Shared ReadOnly Ringzeilen() As String = {
        "#S04010D54002A", "#I00601", "#P8000101010100000000000000001", "#D000FFF", "#D00CFF6",
        "#T150126082400", "#D0FA800", "#D3E87FF", "#D0070FA", "#DFFFF33", "#E0006"}

    Private Shared Function Lesefenster() As SLMRead
        Testumgebung.Starten()
        language = "de"
        propfad = Path.GetDirectoryName(Application.ExecutablePath)
        ' wie nach dem Start des Programms auf Deutsch (read_Language)
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Dim f As New SLMRead()
        Dim h As IntPtr = f.Handle 'Invoke läuft damit auf diesem Thread
        f.dterstellen()
        ' dateiladen gibt die Datei an das Hauptfenster dieses Threads weiter
        Dim haupt As frmPellaRix = PellaRix.My.MyProject.Forms.frmPellaRix
        If haupt.table Is Nothing Then haupt.table = New DataTable()
        Return f
    End Function

    Private Shared Sub Aufraeumen()
        PellaRix.My.MyProject.Forms.frmPellaRix.tmrStartLaden.Enabled = False
    End Sub

    Private Shared Function Ordner() As String
        Dim pfad As String = Path.Combine(Path.GetTempPath(), "pellarix-geraet-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(pfad)
        Return pfad
    End Function

    Private Shared Function Messdaten(ByVal sld As String) As List(Of String)
        Dim zeilen() As String = File.ReadAllLines(sld)
        Return zeilen.Skip(24).ToList()
    End Function

    Private Shared Sub Klicken(ByVal f As SLMRead, ByVal handler As String)
        GetType(SLMRead).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
    End Sub

    ''' <summary>Übertragungsart und Baudrate, wie im Fenster gewählt.</summary>
    Private Shared Sub Waehlen(ByVal f As SLMRead, ByVal uebertragung As String)
        f.cbübertragung.Items.Add(uebertragung)
        f.cbübertragung.SelectedIndex = 0
        f.cboBR.Items.Add(115200)
        f.cboBR.SelectedIndex = 0
    End Sub

    <Fact>
    Public Sub UsbAuslesenSchreibtDieWerteDesGeraets()
        Dim dir As String = Ordner()
        Dim sld As String = Path.Combine(dir, "usb.sld")
        Environment.SetEnvironmentVariable("PELLARIX_HID_READ_WAIT_MS", "20")
        Using m As New Meldungen()
            Dim f As SLMRead = Lesefenster()
            f.baudrate = 115200
            Assert.True(f.VerbindungErstellen())
            f.filename = sld
            f.leseUSB(sld)
            ' dateiladen hat die Datei dem Hauptfenster gegeben, dessen Zeitgeber sie einliest
            Dim haupt As frmPellaRix = PellaRix.My.MyProject.Forms.frmPellaRix
            Assert.Equal(sld, haupt.strDateiname)
            Assert.True(haupt.tmrStartLaden.Enabled)
            Assert.Equal(res.Read_ResX(language, 164), haupt.lblStatus_Anzeige.Text)
            Aufraeumen()
            Assert.Empty(m.Texte)
        End Using

        ' device-data.txt liegt neben den Tests: die Werte, die der Stand-in sendet
        Dim werte As New List(Of String)
        Dim inWerten As Boolean = False
        For Each zeile As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "device-data.txt"))
            If inWerten AndAlso zeile.Trim <> "" AndAlso Not zeile.StartsWith("#") Then
                Dim teile() As String = zeile.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                werte.Add(vbTab & CInt(teile(0)) & vbTab & CDec(Val(teile(1))))
            End If
            If zeile.StartsWith("values:") Then inWerten = True
        Next
        Dim kopf() As String = File.ReadAllLines(sld)
        Assert.Equal("Gerätenummer" & vbTab & "121234", kopf(2))
        Assert.Equal("Datum" & vbTab & CStr(New Date(2026, 1, 15)), kopf(8))
        Assert.Equal(240, werte.Count)
        Assert.Equal(werte, Messdaten(sld))
    End Sub

    ''' <summary>
    ''' "Manuell auslesen" über USB: das Auslesen läuft auf dem Thread des Fensters (Monos Steuerelemente
    ''' vertragen keinen anderen); wenn der Knopf zurückkehrt, hat das Hauptfenster die Datei.
    ''' </summary>
    <Fact>
    Public Sub UsbVonHandAuslesenGibtDieDateiDemHauptfenster()
        Dim sld As String = Path.Combine(Ordner(), "hand.sld")
        Environment.SetEnvironmentVariable("PELLARIX_HID_READ_WAIT_MS", "20")
        Dim f As SLMRead = Lesefenster()
        Waehlen(f, "USB Kabel")
        Using bediener As New Dialogbediener(sld, "Save")
            Klicken(f, "Button1_Click")
            Assert.Equal(sld, PellaRix.My.MyProject.Forms.frmPellaRix.strDateiname)
            Aufraeumen()
            Assert.Empty(bediener.Texte)
        End Using
        Assert.Equal(240, Messdaten(sld).Count)
    End Sub

    ''' <summary>
    ''' Speichern abgebrochen: nach Meldung 340 hört das Auslesen auf (Auslesen starten über USB,
    ''' von Hand über USB und über die serielle Schnittstelle), das Hauptfenster lädt nichts.
    ''' </summary>
    <Fact>
    Public Sub AbgebrochenesSpeichernBeendetDasAuslesen()
        For Each fall As String() In {({"ReadStart_Click", "USB Kabel"}), ({"Button1_Click", "USB Kabel"}), ({"Button1_Click", "serielle Schnittstelle(RS232)"})}
            Dim f As SLMRead = Lesefenster()
            Waehlen(f, fall(1))
            Using bediener As New Dialogbediener("Cancel")
                Klicken(f, fall(0))
                Assert.False(PellaRix.My.MyProject.Forms.frmPellaRix.tmrStartLaden.Enabled, fall(0))
                Aufraeumen()
                Assert.Equal({res.Read_ResX(language, 340)}, bediener.Texte.ToArray())
            End Using
        Next
    End Sub

    ''' <summary>
    ''' "Auslesen starten" ohne offene USB-Verbindung: das Fenster zeigt Meldung 456, Schrift und
    ''' Text ändern sich auf seinem Thread (Monos Zeichnen verträgt keinen anderen).
    ''' </summary>
    <Fact>
    Public Sub AuslesenOhneVerbindungMeldetAufDemThreadDesFensters()
        Dim f As SLMRead = Lesefenster()
        Waehlen(f, "USB Kabel")
        Dim threads As New List(Of Integer)
        AddHandler f.ReadResult.TextChanged, Sub() threads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
        AddHandler f.ReadResult.FontChanged, Sub() threads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
        Using bediener As New Dialogbediener(Path.Combine(Ordner(), "ohne.sld"), "Save")
            Klicken(f, "ReadStart_Click")
            Aufraeumen()
        End Using
        Assert.Contains(res.Read_ResX(language, 456), f.ReadResult.Text)
        Assert.All(threads, Sub(t) Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, t))
    End Sub

    <Fact>
    Public Sub OhneGeraetMeldungUndKeineDatei()
        Dim sld As String = Path.Combine(Ordner(), "leer.sld")
        Environment.SetEnvironmentVariable("PELLARIX_DEVICE_ABSENT", "1")
        Try
            Using m As New Meldungen()
                Dim f As SLMRead = Lesefenster()
                f.baudrate = 115200
                f.filename = sld
                f.USBlesen()
                Aufraeumen()
                Assert.Equal({res.Read_ResX(language, 463)}, m.Texte)
            End Using
        Finally
            Environment.SetEnvironmentVariable("PELLARIX_DEVICE_ABSENT", Nothing)
        End Try
        Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(sld)))
    End Sub

    <Fact>
    Public Sub AuswertenLiestSeriennummerIntervallNegativeTemperaturUndRingspeicher()
        Dim dir As String = Ordner()
        Dim tabelle As New DataTable()
        tabelle.Columns.Add("strEingelesen", GetType(String))
        For Each zeile As String In Ringzeilen
            tabelle.Rows.Add(zeile & vbCr)
        Next
        Using m As New Meldungen()
            ' zweimal, wie zwei Auslesungen in einer Sitzung (jede mit neuem Lesefenster)
            Dim f As SLMRead = Nothing
            For auslesung As Integer = 1 To 2
                f = Lesefenster()
                f.filename = Path.Combine(dir, "ring.sld")
                f.auswerten(tabelle, 115200)
                Aufraeumen()
                Assert.Empty(m.Texte)
                Assert.Equal(New DateTime(2026, 1, 15, 8, 0, 0), f.startdatum)
            Next

            Assert.Equal("0401", f.deviceid)
            Assert.Equal("34", f.Version)
            Assert.Equal("0042", f.seriennummer) 'auf vier Stellen aufgefüllt
            Assert.Equal(6, CInt(f.Intervall))
            ' #T steht nach zwei Werten: der Ringspeicher setzt den Start vier Intervalle zurück
            Assert.Equal(New DateTime(2026, 1, 15, 8, 0, 0), f.startdatum)
            Assert.Equal(New DateTime(2026, 1, 15, 8, 36, 0), f.datumende)
            Dim temperaturen As List(Of Decimal) = f.dtauswertung.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("dblTemperatur"))).ToList()
            Assert.Equal(New Decimal() {-0.1D, -1D, -204.8D, 204.7D, 25D, -20.5D}, temperaturen)
            Dim leistung As List(Of Decimal) = f.dtauswertung.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("dblPtotal"))).ToList()
            Assert.Equal(New Decimal() {0D, 12D, 250D, 1000D, 7D, 4095D}, leistung)
        End Using
    End Sub

    ''' <summary>
    ''' Ringspeicher mit 10 Sekunden: der Start liegt vier Intervalle vor dem #T, auf die Sekunde.
    ''' </summary>
    <Fact>
    Public Sub RingspeicherMitZehnSekundenBeginntAufDieSekunde()
        Dim tabelle As New DataTable()
        tabelle.Columns.Add("strEingelesen", GetType(String))
        For Each zeile As String In Ringzeilen
            tabelle.Rows.Add(zeile.Replace("#I00601", "#I00A04").Replace("#T150126082400", "#T150126080040") & vbCr)
        Next
        Using m As New Meldungen()
            Dim f As SLMRead = Lesefenster()
            f.filename = Path.Combine(Ordner(), "ring10.sld")
            f.auswerten(tabelle, 115200)
            Aufraeumen()
            Assert.Empty(m.Texte)
            Assert.Equal(New DateTime(2026, 1, 15, 8, 0, 0), f.startdatum)
        End Using
    End Sub

    <Fact>
    Public Sub DtauswertenNimmtDieZeilenAusDerTelDatei()
        Dim dir As String = Ordner()
        Dim sld As String = Path.Combine(dir, "ring.sld")
        ' Aufgezeichnete .tel (USB): die Bytes ab dem ersten 40er-Block, NUL für nicht gelesene
        File.WriteAllText(sld & ".tel", String.Join(vbCrLf, Ringzeilen) & vbCrLf & New String(ChrW(0), 19))
        Using m As New Meldungen()
            Dim f As SLMRead = Lesefenster()
            f.filename = sld
            f.telegrammdatei = sld
            f.baudrate = 115200
            f.dtauswerten()
            Aufraeumen()
            Assert.Empty(m.Texte)
            Assert.Equal(Ringzeilen, f.dteinlesen.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("strEingelesen"))).ToArray())
        End Using
        Assert.Equal({vbTab & "0" & vbTab & -0.1D, vbTab & "12" & vbTab & -1D, vbTab & "250" & vbTab & -204.8D,
                      vbTab & "1000" & vbTab & 204.7D, vbTab & "7" & vbTab & 25D, vbTab & "4095" & vbTab & -20.5D}, Messdaten(sld))
    End Sub

    <Fact>
    Public Sub EinstellenSendetDenGewaehltenRahmen()
        Dim log As String = Path.Combine(Ordner(), "geraet.log")
        Environment.SetEnvironmentVariable("PELLARIX_DEVICE_LOG", log)
        Try
            Using m As New Meldungen()
                Dim f As SLMRead = Lesefenster()
                f.boolusb = True
                f.rbamorph.Checked = True
                f.rbC.Checked = True
                f.rb10sec.Checked = True
                f.rbAutoOFF.Checked = True
                f.rbdatenlogger.Checked = True
                f.cbmessungstarten.Checked = True
                Klicken(f, "btnkalib_Click")
                Assert.Equal({res.Read_ResX(language, 467)}, m.Texte)
            End Using
        Finally
            Environment.SetEnvironmentVariable("PELLARIX_DEVICE_LOG", Nothing)
        End Try
        Dim zeilen() As String = File.ReadAllLines(log)
        ' W, neun "0", Sleep "1", Cell "0", amorph "2", "0", °C "0", "0", 10 s "3", "0", Auto-OFF "0"
        Assert.Contains(zeilen, Function(z) z.StartsWith("settings: W000000000102000300 "))
        Assert.Contains("measurement started: mode S (logger)", zeilen)
    End Sub

    ''' <summary>
    ''' Uhr stellen über USB: das Gerät bekommt T und zwölf Ziffern. Gibt das Datum der Kultur keine
    ''' sechs Ziffern, steht nur Meldung 398 da, und das Gerät bekommt nichts.
    ''' </summary>
    <Fact>
    Public Sub UhrStellenUeberUsbNurMitSechsZiffernImDatum()
        Dim log As String = Path.Combine(Ordner(), "uhr.log")
        Environment.SetEnvironmentVariable("PELLARIX_DEVICE_LOG", log)
        Environment.SetEnvironmentVariable("PELLARIX_HID_READ_WAIT_MS", "20")
        Try
            Using m As New Meldungen()
                Dim f As SLMRead = Lesefenster()
                f.boolusb = True
                Klicken(f, "btnset_Click")
                Dim gestellt As Integer = File.ReadAllLines(log).Count(Function(z) z.StartsWith("clock set: "))
                Assert.True(gestellt > 0)
                Dim kurz As Globalization.CultureInfo = CType(Threading.Thread.CurrentThread.CurrentCulture.Clone(), Globalization.CultureInfo)
                kurz.DateTimeFormat.ShortDatePattern = "dd.MM.yy"
                Threading.Thread.CurrentThread.CurrentCulture = kurz
                Klicken(f, "btnset_Click")
                Assert.EndsWith(res.Read_ResX(language, 398), f.ReadResult.Text)
                Assert.Equal(gestellt, File.ReadAllLines(log).Count(Function(z) z.StartsWith("clock")))
                Assert.Empty(m.Texte)
            End Using
        Finally
            Environment.SetEnvironmentVariable("PELLARIX_DEVICE_LOG", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Startet den seriellen Stand-in mit seinem Link und diesen weiteren Argumenten und wartet
    ''' (bis 10 s), bis er lauscht.
    ''' </summary>
    Private Shared Function SeriellStarten(ByVal link As String, ByVal argumente As String) As Process
        Dim bereit As String = Path.Combine(Ordner(), "bereit")
        Dim skript As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "serialdevice", "serialdevice.py"))
        Dim geraet As Process = Process.Start(New ProcessStartInfo("python3", """" & skript & """ --link " & link & " " & argumente & " --ready """ & bereit & """") With {.UseShellExecute = False})
        Dim bis As DateTime = DateTime.Now.AddSeconds(10)
        While Not File.Exists(bereit) AndAlso DateTime.Now < bis
            Threading.Thread.Sleep(100)
        End While
        Return geraet
    End Function

    Private Shared Sub SeriellBeenden(ByVal geraet As Process)
        ' TERM: der Stand-in nimmt seinen Link wieder weg
        Process.Start("kill", "-TERM " & geraet.Id).WaitForExit()
        If Not geraet.WaitForExit(5000) Then geraet.Kill()
    End Sub

    <SeriellerStandIn>
    Public Sub UhrStellenUeberDieSerielleSchnittstelle()
        Dim dir As String = Ordner()
        Dim log As String = Path.Combine(dir, "seriell.log")
        Dim link As String = "/dev/ttyUSB71"
        Dim geraet As Process = SeriellStarten(link, "--log """ & log & """")
        Try
            Using m As New Meldungen()
                Dim f As SLMRead = Lesefenster()
                f.boolrs232 = True
                f.cboPorts.Items.Add(link)
                f.cboPorts.SelectedIndex = 0
                f.cboBR.Items.Add(115200)
                f.cboBR.SelectedIndex = 0
                Dim vorher As DateTime = DateTime.Now
                Klicken(f, "btnset_Click")
                Assert.Equal({"new date set"}, m.Texte)
                Dim gestellt As String = File.ReadAllLines(log).Single(Function(z) z.StartsWith("clock set: "))
                Dim uhr As DateTime = DateTime.ParseExact(gestellt.Substring(11, 17), "dd.MM.yy HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
                Assert.InRange(uhr, vorher.AddSeconds(-2), DateTime.Now.AddSeconds(2))
            End Using
        Finally
            SeriellBeenden(geraet)
        End Try
    End Sub

    ''' <summary>
    ''' Anlagenüberwachung am seriellen Stand-in (--live): START ohne Port meldet den Fehler, mit
    ''' Port kommen Messwerte in die .csv, und Schließen beendet das Lesen wie STOP.
    ''' </summary>
    <SeriellerStandIn>
    Public Sub AnlagenueberwachungSchreibtMesswerteUndEndetBeimSchliessen()
        Dim dir As String = Ordner()
        Dim link As String = "/dev/ttyUSB72"
        Dim geraet As Process = SeriellStarten(link, "--live --period 1")
        Try
            Dim bis As DateTime
            Using m As New Meldungen()
                Testumgebung.Starten()
                Dim a As New frmAnlagenueber()
                a.Show()
                a.radcsv.Checked = True
                a.dateiname = Path.Combine(dir, "anlage")
                a.cbports.Text = ""
                a.GetType().GetMethod("btnstart_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(a, {a, EventArgs.Empty})
                Assert.Equal(1, m.Texte.Count)
                a.cbports.Text = link
                a.GetType().GetMethod("btnstart_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(a, {a, EventArgs.Empty})
                bis = DateTime.Now.AddSeconds(15)
                While Not File.Exists(a.csvDateiname) AndAlso DateTime.Now < bis
                    Application.DoEvents()
                    Threading.Thread.Sleep(50)
                End While
                Assert.Matches("^.+;\d+;-?\d+,\d$", File.ReadAllLines(a.csvDateiname)(0))
                a.Close()
                bis = DateTime.Now.AddSeconds(10)
                While Not m.Texte.Contains("Messung beendet") AndAlso DateTime.Now < bis
                    Application.DoEvents()
                    Threading.Thread.Sleep(50)
                End While
                Assert.Contains("Messung beendet", m.Texte)
            End Using
        Finally
            SeriellBeenden(geraet)
        End Try
    End Sub
End Class

''' <summary>
''' Läuft nur als root (der Stand-in legt einen Link in /dev an) und mit LD_PRELOAD auf
''' stubs/serialdevice/libptymodem.so (SerialPort.Open setzt DTR/RTS, was ein Pseudo-Terminal
''' ablehnt); sonst übersprungen mit dieser Meldung.
''' </summary>
Public Class SeriellerStandInAttribute
    Inherits FactAttribute
    Public Sub New()
        Dim preload As String = If(Environment.GetEnvironmentVariable("LD_PRELOAD"), "")
        If Environment.UserName <> "root" Then
            Skip = "serieller Stand-in: braucht root (Link in /dev)"
        ElseIf Not preload.Contains("libptymodem.so") Then
            Skip = "serieller Stand-in: Testlauf mit LD_PRELOAD=<repo>/stubs/serialdevice/libptymodem.so starten (make -C stubs/serialdevice)"
        End If
    End Sub
End Class

''' <summary>
''' Schließt die Meldungsfenster (MessageBox) des Programms, solange es besteht, und sammelt ihre
''' Texte; die Zeitgeber-Ticks kommen in der Nachrichtenschleife des Meldungsfensters.
''' </summary>
Friend Class Meldungen
    Implements IDisposable
    Private WithEvents uhr As New System.Windows.Forms.Timer With {.Interval = 100}
    Friend ReadOnly Texte As New List(Of String)

    Friend Sub New()
        Testumgebung.NachrichtenschlangeAnlegen()
        uhr.Start()
    End Sub

    Private Sub uhr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles uhr.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso f.Tag Is Nothing Then
                f.Tag = "gesehen"
                Dim feld As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Texte.Add(CStr(feld.GetValue(f)))
                f.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        uhr.Stop()
        uhr.Dispose()
    End Sub
End Class
