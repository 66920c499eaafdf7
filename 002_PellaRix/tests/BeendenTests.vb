Imports System.IO
Imports System.Reflection
Imports System.Reflection.Emit
Imports Microsoft.Win32

''' <summary>
''' Das Beenden: FormClosed fragt bei eingelesenen Daten nach dem Speichern (Text 129), führt
''' bei bestandener Zeitregistrierung Zeitsetzer2 aus und endet mit End; ein Fehler beim Start
''' endet nach seiner Meldung ebenso. End beendet den ganzen Prozess, darum läuft das
''' Hauptfenster in einem eigenen Prozess: ein kleines Programm, das die Tests hier anlegen, ruft
''' <see cref="Kind"/> bzw. <see cref="KindOhneSprache"/> auf.
''' </summary>
Public Class BeendenTests
    Private Const Geraet As String = "120099"

    ''' <summary>Führt die Methode name dieser Klasse in einem eigenen Prozess aus; gibt seine Zeilen und seinen Exit-Code.</summary>
    Private Shared Function ImKindprozess(ByVal name As String, ByRef exitCode As Integer) As String()
        Testumgebung.Starten()
        propfad = Path.GetDirectoryName(Application.ExecutablePath)
        Dim ordner As String = AppDomain.CurrentDomain.BaseDirectory
        Dim programm As String = "Beenden" & Guid.NewGuid().ToString("N")
        Dim ab As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName(programm), AssemblyBuilderAccess.Save, ordner)
        Dim mb As ModuleBuilder = ab.DefineDynamicModule(programm, programm & ".exe")
        Dim tb As TypeBuilder = mb.DefineType("Start", TypeAttributes.Public)
        Dim main As MethodBuilder = tb.DefineMethod("Main", MethodAttributes.Public Or MethodAttributes.Static, GetType(Void), Type.EmptyTypes)
        main.GetILGenerator().Emit(OpCodes.Call, GetType(BeendenTests).GetMethod(name))
        main.GetILGenerator().Emit(OpCodes.Ret)
        tb.CreateType()
        ab.SetEntryPoint(main, PEFileKinds.ConsoleApplication)
        ab.Save(programm & ".exe")
        Try
            Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(ordner, programm & ".exe") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = ordner}
            Using p As Process = Process.Start(psi)
                Dim zeilen() As String = p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Assert.True(p.WaitForExit(60000))
                exitCode = p.ExitCode
                Return zeilen
            End Using
        Finally
            File.Delete(Path.Combine(ordner, programm & ".exe"))
        End Try
    End Function

    <Fact>
    Public Sub BeendenFragtNachDemSpeichernUndFuehrtDieUhrNach()
        Dim vorher As DateTime = DateTime.UtcNow
        Dim exitCode As Integer
        Dim zeilen() As String = ImKindprozess("Kind", exitCode)
        Assert.Equal(0, exitCode)
        ' Zeitregistrierung bestanden, Frage 129 mit Nein beantwortet, dann Zeitsetzer2: der
        ' Uhrensatz des Geräts steht auf der Zeit des Beendens (der Kindprozess hat ihn gelöscht).
        Assert.Equal({"zeitregOK True", res.Read_ResX("de", 129)}, zeilen)
        ' Monos Registry liegt in Dateien; dieser Prozess hält den Schlüssel zwischengespeichert
        ' und sähe den Wert des anderen Prozesses nicht: darum die Datei selbst.
        Dim werte As New Xml.XmlDocument()
        werte.Load(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".mono", "registry", "CurrentUser", "software", "pellarix2", "values.xml"))
        Dim satz As Xml.XmlNode = werte.SelectSingleNode("/values/value[@name='Uhr_" & Geraet & "']")
        Assert.NotNull(satz)
        Assert.InRange(New DateTime(CLng(satz.InnerText), DateTimeKind.Utc), vorher, DateTime.UtcNow)
    End Sub

    ''' <summary>
    ''' Eine Kultur ohne unterstützte Sprache (LANG=C): der Start scheitert mit seiner Meldung,
    ''' nach OK endet das Programm still (Exit-Code 0), der Startbildschirm ist dann zu.
    ''' </summary>
    <Fact>
    Public Sub StartfehlerEndetNachSeinerMeldungStill()
        Dim exitCode As Integer
        Dim zeilen() As String = ImKindprozess("KindOhneSprache", exitCode)
        ' Unter Last schreibt Mono manchmal einen abgefangenen Malfehler dazwischen (Region.Exclude
        ' in WmPaint); das Programm läuft dabei weiter.
        Assert.StartsWith("Error occured at starting process!", zeilen(0))
        Assert.Equal("gebundene Fenster 0, Startbildschirm False", zeilen.Last())
        Assert.Equal(0, exitCode)
    End Sub

    ''' <summary>
    ''' Im eigenen Prozess: das Hauptfenster wie beim Start, Daten des Geräts eingelesen, dann
    ''' schließen; die Frage wird mit Nein beantwortet und ihr Text ausgegeben.
    ''' </summary>
    Public Shared Sub Kind()
        Testumgebung.Starten()
        Dim uhren As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\PellaRix2")
        uhren.DeleteValue("Uhr_" & Geraet, False)
        uhren.Close()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Dim f As frmPellaRix = PellaRix.My.MyProject.Forms.frmPellaRix
        f.Show()
        Testumgebung.StartbildschirmAbwarten()
        Console.Out.Write("zeitregOK " & f.zeitregOK & vbLf)
        GetType(frmPellaRix).GetField("MacNo", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, Geraet)
        f.einlesenOK = True
        MeldungBeantworten(DialogResult.No)
        f.Close()
    End Sub

    ''' <summary>Im eigenen Prozess: der Start unter der invarianten Kultur (wie LANG=C.UTF-8 unter Mono).</summary>
    Public Shared Sub KindOhneSprache()
        Testumgebung.Starten()
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Testumgebung.NachrichtenschlangeAnlegen()
        MeldungBeantworten(DialogResult.OK)
        ' Hinge die Meldung beim Ende noch am Hauptfenster, löste Monos Finalizer sie nach der
        ' X-Verbindung von ihm (ObjectDisposedException, Exit-Code 255, in jedem zweiten Lauf).
        ' Der Start wie im Programm: nur dann gehört die Meldung dem Hauptfenster.
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() Console.Out.Write("gebundene Fenster " & Application.OpenForms.Cast(Of Form)().Sum(Function(f) f.OwnedForms.Length) & ", Startbildschirm " & Thread1.IsAlive & vbLf)
        GetType(frmPellaRix).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
    End Sub

    ''' <summary>Gibt den Text der nächsten Meldung des Programms aus und beantwortet sie mit antwort.</summary>
    Private Shared Sub MeldungBeantworten(ByVal antwort As DialogResult)
        Dim bediener As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler bediener.Tick, Sub()
                                      For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                          If box.GetType().Name <> "MessageBoxForm" OrElse Not box.Visible Then Continue For
                                          Console.Out.Write(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)) & vbLf)
                                          Console.Out.Flush()
                                          bediener.Stop()
                                          box.DialogResult = antwort
                                      Next
                                  End Sub
        bediener.Start()
    End Sub
End Class
