Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Globalization
Imports Microsoft.Win32

''' <summary>
''' Die Menüs Extras, Optionen und Drucken: Dateien anhängen, Startdatum ändern, Update suchen
''' (gegen den FTP-Stand-in stubs/ftp/start.sh, den der Test selbst startet, wenn er nicht schon
''' läuft, und danach wieder anhält), die Registrierung eines Messgeräts und das Drucken.
''' </summary>
Public Class MenueTests
    Private Const FtpPort As String = "2121"

    ''' <summary>
    ''' Every test calls this first. The culture is set to de-DE so that CDate in the asserts reads
    ''' "dd.MM.yyyy HH:mm", and so that the decimal comma in "21,5" matches what the written files
    ''' contain. language and propfad are globals that the forms under test read.
    ''' </summary>
    Private Shared Sub Vorbereiten()
        Testumgebung.Starten()
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        language = "de"
        ' wie Info_frm.infotext beim Start des Programms
        propfad = Path.GetDirectoryName(Application.ExecutablePath)
    End Sub

    ''' <summary>Eine .sld-Datei, wie das Auslesen des Geräts sie schreibt.</summary>
    Private Shared Sub SldSchreiben(ByVal datei As String, ByVal geraet As String, ByVal start As DateTime, ByVal intervall As Integer, ByVal werte As Integer)
        ' The end time is the start plus intervall × werte minutes. For example, 23:00 + 1 × 120
        ' gives 01:00 on the next day.
        Dim ende As DateTime = start.AddMinutes(intervall * werte)
        Using sw As New StreamWriter(datei)
            sw.WriteLine("SLM0401")
            sw.WriteLine("Version 34")
            sw.WriteLine("Gerätenummer" & vbTab & geraet)
            ' These four blank lines fix the layout. "Start" lands at index 7, its Datum and Zeit
            ' at 8 and 9, and the Ende Datum and Zeit at 12 and 13. The tests read exactly those
            ' indices back.
            For i As Integer = 1 To 4
                sw.WriteLine()
            Next
            sw.WriteLine("Start")
            sw.WriteLine("Datum" & vbTab & start.ToString("dd.MM.yyyy"))
            sw.WriteLine("Zeit" & vbTab & start.ToString("HH:mm"))
            sw.WriteLine()
            sw.WriteLine("Ende")
            sw.WriteLine("Datum" & vbTab & ende.ToString("dd.MM.yyyy"))
            sw.WriteLine("Zeit" & vbTab & ende.ToString("HH:mm"))
            sw.WriteLine()
            ' The interval is in minutes, the same unit that AddMinutes uses above.
            sw.WriteLine("Intervall" & vbTab & intervall)
            sw.WriteLine()
            sw.WriteLine()
            sw.WriteLine()
            ' Counting from index 0, the header up to "Messdaten" is 24 lines, so the first value
            ' lands at index 24. That is the "24 +" in the line-count asserts.
            sw.WriteLine("Titel" & vbTab & "Einstahlung" & vbTab & "Temperatur")
            sw.WriteLine("Formelzeichen" & vbTab & "Ptot" & vbTab & "Tmes")
            sw.WriteLine("Einheit" & vbTab & "W/m2" & vbTab & "°C")
            sw.WriteLine("Mittelwert")
            sw.WriteLine("Messdaten")
            ' Value i is written as 100 + i. A series therefore begins with "101", and a series of
            ' 60 ends with "160", which lets the tests tell which input file a row came from.
            For i As Integer = 1 To werte
                sw.WriteLine(vbTab & (100 + i) & vbTab & "21,5")
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Each call makes its own GUID-named folder, so tests never share files. Only the folder is
    ''' created, not the file. Sibling paths are derived from its directory.
    ''' </summary>
    Private Shared Function Temporaer(ByVal name As String) As String
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "pellarix-menue-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(ordner)
        Return Path.Combine(ordner, name)
    End Function

    ''' <summary>
    ''' The field is looked up on the object's runtime type. A non-public field declared only in a
    ''' base class is not found there. GetField then returns Nothing, and SetValue throws, which
    ''' fails the test.
    ''' </summary>
    Private Shared Sub FeldSetzen(ByVal objekt As Object, ByVal name As String, ByVal wert As Object)
        objekt.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(objekt, wert)
    End Sub

    <Fact>
    Public Sub DateienAnhaengenSchreibtBeideMessreihenMitNeuemEnde()
        Vorbereiten()
        Dim datei1 As String = Temporaer("teil1.sld")
        Dim datei2 As String = Path.Combine(Path.GetDirectoryName(datei1), "teil2.sld")
        Dim ziel As String = Path.Combine(Path.GetDirectoryName(datei1), "gesamt")
        ' Beginn am 5.2. 23:00, 120 + 60 Werte zu 1 Minute: das Ende fällt auf den 6.2. 02:00
        SldSchreiben(datei1, "121234", New DateTime(2026, 2, 5, 23, 0, 0), 1, 120)
        ' The second part starts at 01:00, exactly where the first ends (23:00 + 120 min). The
        ' joined series is therefore contiguous: 180 values ending at 02:00 the next day.
        SldSchreiben(datei2, "121234", New DateTime(2026, 2, 6, 1, 0, 0), 1, 60)

        Dim frm As New frmdateinanhängen()
        ' The private file names are set directly instead of being picked through the form's open
        ' dialogs.
        FeldSetzen(frm, "dateiname1", datei1)
        FeldSetzen(frm, "dateiname2", datei2)
        ' The "Save" click below accepts this preset name. The result is expected under this name
        ' plus ".sld".
        frm.SaveFileDialog1.FileName = ziel
        frm.Show()
        ' This is the default instance of the main form. It is shown under a helper with no
        ' buttons queued, so any modal box raised during startup is closed and its text recorded.
        Dim haupt As frmPellaRix = PellaRix.My.MyProject.Forms.frmPellaRix
        Using bediener As New Dialogbediener()
            haupt.Show()
            Testumgebung.StartbildschirmAbwarten()
        End Using
        ' Eine früher geladene Messung: die zusammengefügte ersetzt sie.
        haupt.leseDatei(datei2)
        ' The helper consumes captions in queue order. "Save" answers the save dialog first, then
        ' "Yes" answers the question whether to load the file.
        Using bediener As New Dialogbediener("Save", "Yes")
            ' The click handler is private, so it is called through reflection with the usual
            ' sender and empty event args.
            GetType(frmdateinanhängen).GetMethod("btnverbinden_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {frm.btnverbinden, EventArgs.Empty})
            ' "Laden" gibt die geschriebene Datei an das Hauptfenster, dessen Leser sie liest
            haupt.tmrStartLaden.Enabled = False
            Assert.Equal(ziel & ".sld", haupt.strDateiname)
            haupt.leseDatei(haupt.strDateiname)
            ' Texte(0) is the message text recorded when "Yes" was clicked.
            Assert.Equal("Möchten Sie die erstellte Datei in PellaRix laden?", bediener.Texte(0))
        End Using
        Assert.Equal(New DateTime(2026, 2, 5, 23, 0, 0), haupt.startZeit)
        ' As asserted, endedat is midnight of the end day even though the series ends at 02:00.
        Assert.Equal(New DateTime(2026, 2, 6), haupt.endedat)
        ' There are 181 rows for 180 written values. The other test shows the same pattern: 21
        ' rows for 20 values.
        Assert.Equal(181, haupt.table.Rows.Count)
        Assert.Equal(New DateTime(2026, 2, 5, 23, 0, 0), haupt.smaltable.DefaultView(0)("Zeit"))

        Dim zeilen() As String = File.ReadAllLines(ziel & ".sld")
        ' 24 header lines plus 120 + 60 data lines.
        Assert.Equal(24 + 180, zeilen.Length)
        Assert.Equal("Datum" & vbTab & "05.02.2026", zeilen(8))
        ' Substring(6) drops "Datum" plus its tab, and Substring(5) drops "Zeit" plus its tab. The
        ' remaining "dd.MM.yyyy HH:mm" is parsed under the de-DE culture.
        Assert.Equal(New DateTime(2026, 2, 6, 2, 0, 0), CDate(zeilen(12).Substring(6) & " " & zeilen(13).Substring(5)))
        Assert.Equal(vbTab & "101" & vbTab & "21,5", zeilen(24))
        ' The last line carries the second file's last value (100 + 60), so its rows follow the
        ' first file's rows.
        Assert.Equal(vbTab & "160" & vbTab & "21,5", zeilen(zeilen.Length - 1))

    End Sub

    ''' <summary>
    ''' Verbinden ohne gewählte Dateien meldet den Fehler, abgebrochenes Speichern schreibt nichts,
    ''' und ein Nein zum Laden der geschriebenen Datei ist kein Schreibfehler.
    ''' </summary>
    <Fact>
    Public Sub DateienAnhaengenOhneDateienOhneNamenOderOhneLaden()
        Vorbereiten()
        Dim datei1 As String = Temporaer("teil1.sld")
        Dim datei2 As String = Path.Combine(Path.GetDirectoryName(datei1), "teil2.sld")
        Dim ziel As String = Path.Combine(Path.GetDirectoryName(datei1), "gesamt")
        SldSchreiben(datei1, "121234", New DateTime(2026, 2, 5, 23, 0, 0), 1, 120)
        SldSchreiben(datei2, "121234", New DateTime(2026, 2, 6, 1, 0, 0), 1, 60)
        ' Each call builds a fresh form, optionally sets both files, clicks "verbinden" with the
        ' given answers queued, and returns the recorded message texts.
        Dim verbinden = Function(mitDateien As Boolean, knoepfe As String()) As List(Of String)
                            Dim frm As New frmdateinanhängen()
                            If mitDateien Then
                                FeldSetzen(frm, "dateiname1", datei1)
                                FeldSetzen(frm, "dateiname2", datei2)
                            End If
                            frm.SaveFileDialog1.FileName = ziel
                            frm.Show()
                            Using bediener As New Dialogbediener(knoepfe)
                                GetType(frmdateinanhängen).GetMethod("btnverbinden_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {frm.btnverbinden, EventArgs.Empty})
                                ' The form is closed inside the Using so the helper's timer is
                                ' still running while it closes.
                                frm.Close()
                                Return bediener.Texte
                            End Using
                        End Function

        ' Without files, exactly one message appears. With no captions queued, the helper closes
        ' it and records its text.
        Assert.Single(verbinden(False, {}))
        ' Cancelling the file dialog records nothing, because only boxes carrying msgbox_text
        ' contribute text.
        Assert.Empty(verbinden(True, {"Cancel"}))
        Assert.False(File.Exists(ziel & ".sld"))
        Assert.Equal({"Möchten Sie die erstellte Datei in PellaRix laden?"}, verbinden(True, {"Save", "No"}))
        ' Answering "No" to loading still leaves the full 204-line file written.
        Assert.Equal(24 + 180, File.ReadAllLines(ziel & ".sld").Length)
    End Sub

    <Fact>
    Public Sub StartdatumAendernSchreibtNeuenStartUndNeuesEnde()
        Vorbereiten()
        Dim datei As String = Temporaer("messung.sld")
        ' 20 values at 6 minutes each span two hours, which is what the end-time assert below
        ' relies on.
        SldSchreiben(datei, "121234", New DateTime(2026, 1, 15, 8, 0, 0), 6, 20)

        Dim frm As New frmstartdatum()
        frm.Show()
        FeldSetzen(frm, "dateiname", datei)
        frm.DateTimePicker1.Value = New DateTime(2026, 3, 9)
        frm.txth.Text = "22"
        ' The new start is 22:30 on the picked date.
        frm.txtmin.Text = "30"
        ' Eine neue Datei, deren Speichern abgebrochen wird: nichts geschrieben, nichts gemeldet.
        frm.cbneueDatei.Checked = True
        ' The name carries no extension. The check below looks for it with ".sld" appended.
        frm.SaveFileDialog1.FileName = Path.Combine(Path.GetDirectoryName(datei), "neu")
        Using bediener As New Dialogbediener("Cancel")
            frm.btnübernehmen.PerformClick()
            Assert.Empty(bediener.Texte)
        End Using
        Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(datei), "neu.sld")))
        frm.cbneueDatei.Checked = False
        ' Switching to overwrite makes the next click write back into the original file.
        frm.cbüberschreiben.Checked = True
        Dim zeilen() As String
        Dim haupt As frmPellaRix = PellaRix.My.MyProject.Forms.frmPellaRix
        Using bediener As New Dialogbediener()
            haupt.Show()
            Testumgebung.StartbildschirmAbwarten()
        End Using
        ' Eine früher geladene Messung: die geänderte ersetzt sie.
        Dim frueher As String = Temporaer("frueher.sld")
        SldSchreiben(frueher, "121234", New DateTime(2026, 1, 10, 8, 0, 0), 6, 30)
        haupt.leseDatei(frueher)
        ' "Yes" answers the single question shown. Its expected text is taken from the resources
        ' rather than written out.
        Using bediener As New Dialogbediener("Yes")
            frm.btnübernehmen.PerformClick()
            Assert.Equal({res.Read_ResX("de", 378)}, bediener.Texte.ToArray())
            ' The file is read inside the Using, right after the write, before the main form reads
            ' it.
            zeilen = File.ReadAllLines(datei)
        End Using
        ' "Ja" gibt die Datei an das Hauptfenster, dessen Leser sie liest
        haupt.tmrStartLaden.Enabled = False
        Assert.Equal(datei, haupt.strDateiname)
        ' No captions are queued, so any box that leseDatei raises is closed and cannot block the
        ' test.
        Using bediener As New Dialogbediener()
            haupt.leseDatei(datei)
            Assert.Equal(New DateTime(2026, 3, 9, 22, 30, 0), haupt.startZeit)
            Assert.Equal(New DateTime(2026, 3, 10), haupt.endedat)
        End Using
        Assert.Equal(21, haupt.table.Rows.Count)
        ' The header stays at 24 lines and the 20 values are kept.
        Assert.Equal(24 + 20, zeilen.Length)
        Assert.Equal(New DateTime(2026, 3, 9, 22, 30, 0), CDate(zeilen(8).Substring(6) & " " & zeilen(9).Substring(5)))
        ' 20 Werte zu 6 Minuten: zwei Stunden später, am nächsten Tag
        Assert.Equal(New DateTime(2026, 3, 10, 0, 30, 0), CDate(zeilen(12).Substring(6) & " " & zeilen(13).Substring(5)))
    End Sub

    <Fact>
    Public Sub UpdateSucheLaedtDieNeuereVersion()
        Vorbereiten()
        ' This holds the process id of the server this call started, or 0 if one was already
        ' running. Finally passes it back so that only a server started here is stopped.
        Dim server As Integer = FtpStandInStarten()
        ' A new main-form instance is used here rather than the default one.
        Dim haupt As New frmPellaRix()
        Dim geladen As String = Path.GetFullPath("PellaRix2x64.exe")
        ' Any earlier download is removed so that the content assert reads only what this run
        ' fetched.
        If File.Exists(geladen) Then File.Delete(geladen)
        OSversion = "64 Bit Version"
        Try
            ' "Yes" accepts the download and "OK" closes the closing message, giving exactly two
            ' recorded texts.
            Using bediener As New Dialogbediener("Yes", "OK")
                haupt.menoptupdate.PerformClick()
                Assert.Equal(2, bediener.Texte.Count)
                Assert.Equal(res.Read_ResX("de", 584), bediener.Texte(0))
                Assert.StartsWith(res.Read_ResX("de", 582), bediener.Texte(1))
            End Using
            ' The content is the text the local server serves, ending in a bare LF.
            Assert.Equal("PellaRix2x64.exe (Stand-in des Update-Servers)" & vbLf, File.ReadAllText(geladen))
        Finally
            If File.Exists(geladen) Then File.Delete(geladen)
            FtpStandInAnhalten(server)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateSucheOhneNeuereVersionSagtEs()
        Vorbereiten()
        Dim server As Integer = FtpStandInStarten()
        Dim haupt As New frmPellaRix()
        ' MeineVersion is a shared global. It is saved here and restored in Finally so that other
        ' tests see the value they expect.
        Dim version As Date = MeineVersion
        MeineVersion = New DateTime(2020, 1, 1)
        Try
            Using bediener As New Dialogbediener("OK")
                haupt.menoptupdate.PerformClick()
                Assert.Equal({res.Read_ResX("de", 579)}, bediener.Texte.ToArray())
            End Using
        Finally
            MeineVersion = version
            FtpStandInAnhalten(server)
        End Try
    End Sub

    ''' <summary>
    ''' Drucken öffnet die Vorschau; danach druckt Optionen → Printer settings, und ebenso der
    ''' Druckknopf der Vorschau: jedes Mal erreicht ein Auftrag den Drucker (CUPS' PDF-Drucker, der
    ''' ihn in ~/PDF ablegt).
    ''' </summary>
    <Fact>
    Public Sub NachDerVorschauUndAusIhrWirdGedruckt()
        Vorbereiten()
        Dim haupt As frmPellaRix = PellaRix.My.MyProject.Forms.frmPellaRix
        Using bediener As New Dialogbediener()
            haupt.Show()
            Testumgebung.StartbildschirmAbwarten()
        End Using
        ' The tests expect each print job to land as a PDF in this folder.
        Dim ablage As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' The count before printing is taken so that PDFs left by earlier runs do not matter.
        Dim auftraege As Integer = Drucke(ablage)
        Using bediener As New Dialogbediener()
            ' This opens the preview. The helper has no captions, so it closes the preview.
            haupt.MenuItem7.PerformClick()
        End Using
        Using bediener As New Dialogbediener("OK")
            ' "OK" confirms the print dialog.
            haupt.MenuItem11.PerformClick()
        End Using
        Assert.True(Gedruckt(ablage, auftraege + 1), "Printer settings nach der Vorschau")
        ' "Print" presses the preview's print button, then "OK" confirms the print dialog it
        ' opens.
        Using bediener As New Dialogbediener("Print", "OK")
            haupt.MenuItem7.PerformClick()
        End Using
        Assert.True(Gedruckt(ablage, auftraege + 2), "Druckknopf der Vorschau")
    End Sub

    Private Shared Function Drucke(ByVal ablage As String) As Integer
        ' A missing folder counts as 0, so the baseline works before the first print creates it.
        Return If(Directory.Exists(ablage), Directory.GetFiles(ablage, "*.pdf").Length, 0)
    End Function

    ''' <summary>Wartet höchstens 30 s, bis anzahl Drucke in ablage liegen.</summary>
    Private Shared Function Gedruckt(ByVal ablage As String, ByVal anzahl As Integer) As Boolean
        ' Polls every 200 ms and gives up after 30 s. It returns False instead of hanging, and
        ' Assert.True then fails with its message.
        Dim bis As DateTime = DateTime.Now.AddSeconds(30)
        While Drucke(ablage) < anzahl
            If DateTime.Now > bis Then Return False
            Threading.Thread.Sleep(200)
        End While
        Return True
    End Function

    <Fact>
    Public Sub RegistrierungWeistEinenFalschenCodeAb()
        Vorbereiten()
        ' The number of stored values before the attempt. An unchanged count afterwards shows that
        ' nothing was written.
        Dim vorher As Integer = RegistrierteGeraete()
        Dim frm As New Reg_frm()
        frm.Show()
        frm.RegBox.Text = "ABCDEFGHIJKL"
        Using bediener As New Dialogbediener("OK")
            frm.btnRegOk.PerformClick()
            ' Exactly one message is expected, the one taken from the resources.
            Assert.Equal({res.Read_ResX("de", 312)}, bediener.Texte.ToArray())
        End Using
        Assert.Equal(vorher, RegistrierteGeraete())
        frm.Dispose()
    End Sub

    Private Shared Function RegistrierteGeraete() As Integer
        ' The key is opened read-only. If it is missing, zero devices are counted.
        Dim oKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\PellaRix2\Values", False)
        If oKey Is Nothing Then Return 0
        Dim anzahl As Integer = oKey.GetValueNames().Length
        oKey.Close()
        Return anzahl
    End Function

    ''' <summary>
    ''' Startet stubs/ftp/start.sh (läuft der Stand-in schon, gibt es nur sein Zertifikat) und stellt
    ''' die Einstellung FtpServer des Programms auf ihn; gibt die Nummer des Servers, den dieser
    ''' Aufruf gestartet hat (0, wenn er schon lief), für FtpStandInAnhalten.
    ''' </summary>
    Private Shared Function FtpStandInStarten() As Integer
        Dim ordner As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Walks up from the test binaries until a folder holding stubs/ftp/start.sh is found. Past
        ' the file-system root, ordner becomes Nothing and the assert fails.
        Do Until ordner Is Nothing OrElse File.Exists(Path.Combine(ordner.FullName, "stubs", "ftp", "start.sh"))
            ordner = ordner.Parent
        Loop
        Assert.NotNull(ordner)
        ' The script path is quoted so that spaces in it survive.
        Dim psi As New ProcessStartInfo("bash", """" & Path.Combine(ordner.FullName, "stubs", "ftp", "start.sh") & """")
        ' Shell execution must be off for output redirection and custom environment variables to
        ' work.
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.EnvironmentVariables("PELLARIX_FTP_PORT") = FtpPort
        Using p As Process = Process.Start(psi)
            ' The output is read to the end before WaitForExit. Waiting first could block if the
            ' pipe fills.
            Dim ausgabe As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
            PellaRix.My.MySettings.Default.FtpServer = "127.0.0.1:" & FtpPort
            ' If a server was already running, 0 is returned, and stopping the server later leaves
            ' it alone.
            If ausgabe.Contains("already runs") Then Return 0
            ' Otherwise the process id is read from the pid file the script leaves behind.
            Return CInt(File.ReadAllText("/tmp/pellarix-ftp/vsftpd.pid").Trim())
        End Using
    End Function

    Private Shared Sub FtpStandInAnhalten(ByVal server As Integer)
        ' Only a server started by this test run is killed.
        If server <> 0 Then Process.GetProcessById(server).Kill()
    End Sub
End Class

''' <summary>
''' Bedient die modalen Fenster (MessageBox, Datei- und Druckdialoge von Mono, die Druckvorschau),
''' die der Programmcode während eines Tests öffnet: merkt sich die Texte der MessageBoxen und
''' klickt der Reihe nach die Knöpfe mit den gegebenen Aufschriften; ein Pfad kommt in das
''' Namensfeld des Datei-Dialogs, "Print" ist der Druckknopf der Vorschau. Nach einer Minute
''' schließt er, was noch offen ist (der Test hängt nicht, er scheitert).
''' </summary>
Friend Class Dialogbediener
    Implements IDisposable
    ''' <summary>
    ''' A Forms timer ticks on the UI thread whenever a message loop pumps, including the nested
    ''' loop of a modal dialog. That is how it reaches dialogs while the test is blocked inside
    ''' ShowDialog.
    ''' </summary>
    Private WithEvents uhr As New Windows.Forms.Timer With {.Interval = 200}
    ''' <summary>
    ''' Holds captions to click, or rooted paths to type into a file dialog, consumed in order.
    ''' </summary>
    Private ReadOnly knoepfe As Queue(Of String)
    ''' <summary>
    ''' One minute after construction, the remaining captions are dropped and every dialog is simply
    ''' closed.
    ''' </summary>
    Private ReadOnly frist As DateTime = DateTime.Now.AddMinutes(1)
    Friend ReadOnly Texte As New List(Of String)

    ''' <summary>
    ''' With no captions at all, every matching dialog is closed, and message texts are recorded.
    ''' </summary>
    Friend Sub New(ByVal ParamArray knoepfe() As String)
        Me.knoepfe = New Queue(Of String)(knoepfe)
        Testumgebung.NachrichtenschlangeAnlegen()
        uhr.Start()
    End Sub

    ''' <summary>
    ''' Each tick performs at most one action on one dialog and then returns. A dialog opened by the
    ''' previous action is handled on a later tick.
    ''' </summary>
    Private Sub uhr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles uhr.Tick
        If DateTime.Now > frist Then knoepfe.Clear()
        ' A snapshot is taken because closing a form changes OpenForms during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            ' nur MessageBoxen, Datei- und Druckdialoge und die Vorschau (der Startbildschirm läuft in seinem eigenen Thread)
            If Not f.Modal OrElse Not (f.GetType().FullName.StartsWith("System.Windows.Forms.MessageBox") OrElse f.GetType().FullName.StartsWith("System.Windows.Forms.CommonDialog") OrElse TypeOf f Is PrintPreviewDialog) Then Continue For
            ' Only message-box forms carry this private field. For other dialogs, text stays
            ' Nothing.
            Dim feld As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim text As String = If(feld Is Nothing, Nothing, CStr(feld.GetValue(f)))
            If knoepfe.Count = 0 Then
                If text IsNot Nothing Then Texte.Add(text)
                f.Close()
                Return
            End If
            ' das einzige aufklappbare Feld mit Eingabe im Datei-Dialog von Mono: der Dateiname
            Dim namensfeld As ComboBox = Suchen(Of ComboBox)(f, Function(k) k.DropDownStyle = ComboBoxStyle.DropDown)
            ' A rooted path only fills the name field. The following "Save" or "Open" caption
            ' clicks the button on a later tick.
            If Path.IsPathRooted(knoepfe.Peek()) AndAlso namensfeld IsNot Nothing Then
                namensfeld.Text = knoepfe.Dequeue()
                Return
            End If
            If TypeOf f Is PrintPreviewDialog AndAlso knoepfe.Peek() = "Print" Then
                ' Monos Vorschau: der erste Knopf ihrer ToolBar; nach diesem Tick, dessen Zeitgeber im Druckdialog sonst ruht
                knoepfe.Dequeue()
                ' First throws if the preview has no ToolBar.
                Dim leiste As ToolBar = f.Controls.OfType(Of ToolBar)().First()
                f.BeginInvoke(New MethodInvoker(Sub() GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(leiste, {New ToolBarButtonClickEventArgs(leiste.Buttons(0))})))
                Return
            End If
            ' "&" is stripped so that mnemonic captions such as "&Yes" match "Yes".
            Dim knopf As Button = Suchen(Of Button)(f, Function(k) k.Text.Replace("&", "") = knoepfe.Peek())
            ' If this dialog lacks the caption, the next open form is tried and the caption stays
            ' queued.
            If knopf Is Nothing Then Continue For
            knoepfe.Dequeue()
            If text IsNot Nothing Then Texte.Add(text)
            knopf.PerformClick()
            Return
        Next
    End Sub

    ''' <summary>
    ''' Searches depth-first through the nested controls and returns the first match in control
    ''' order, or Nothing if none matches.
    ''' </summary>
    Private Shared Function Suchen(Of T As Control)(ByVal c As Control, ByVal passt As Func(Of T, Boolean)) As T
        For Each k As Control In c.Controls
            If TypeOf k Is T AndAlso passt(DirectCast(k, T)) Then Return DirectCast(k, T)
            Dim b As T = Suchen(k, passt)
            If b IsNot Nothing Then Return b
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Stopping the timer keeps this helper from acting on dialogs of later steps. Forms still open
    ''' are left as they are.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        uhr.Stop()
        uhr.Dispose()
    End Sub
End Class
