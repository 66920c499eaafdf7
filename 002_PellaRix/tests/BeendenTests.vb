Imports System.IO
Imports System.Reflection
Imports System.Reflection.Emit
Imports Microsoft.Win32

''' <summary>
''' Das Beenden: FormClosed fragt bei eingelesenen Daten nach dem Speichern (Text 129), führt
''' bei bestandener Zeitregistrierung Zeitsetzer2 aus und endet mit End. End beendet den ganzen
''' Prozess, darum läuft das Hauptfenster in einem eigenen Prozess: ein kleines Programm, das die
''' Tests hier anlegen, ruft <see cref="Kind"/> auf.
''' </summary>
Public Class BeendenTests
    Private Const Geraet As String = "120099"

    <Fact>
    Public Sub BeendenFragtNachDemSpeichernUndFuehrtDieUhrNach()
        Testumgebung.Starten()
        propfad = Path.GetDirectoryName(Application.ExecutablePath)
        Dim ordner As String = AppDomain.CurrentDomain.BaseDirectory
        Dim name As String = "Beenden" & Guid.NewGuid().ToString("N")
        Dim ab As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName(name), AssemblyBuilderAccess.Save, ordner)
        Dim mb As ModuleBuilder = ab.DefineDynamicModule(name, name & ".exe")
        Dim tb As TypeBuilder = mb.DefineType("Start", TypeAttributes.Public)
        Dim main As MethodBuilder = tb.DefineMethod("Main", MethodAttributes.Public Or MethodAttributes.Static, GetType(Void), Type.EmptyTypes)
        main.GetILGenerator().Emit(OpCodes.Call, GetType(BeendenTests).GetMethod("Kind"))
        main.GetILGenerator().Emit(OpCodes.Ret)
        tb.CreateType()
        ab.SetEntryPoint(main, PEFileKinds.ConsoleApplication)
        ab.Save(name & ".exe")

        Dim vorher As DateTime = DateTime.UtcNow
        Dim zeilen() As String
        Try
            Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(ordner, name & ".exe") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = ordner}
            Using p As Process = Process.Start(psi)
                zeilen = p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Assert.True(p.WaitForExit(60000))
                Assert.Equal(0, p.ExitCode)
            End Using
        Finally
            File.Delete(Path.Combine(ordner, name & ".exe"))
        End Try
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
        Dim bediener As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler bediener.Tick, Sub()
                                      For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                          If box.GetType().Name <> "MessageBoxForm" OrElse Not box.Visible Then Continue For
                                          Console.Out.Write(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)) & vbLf)
                                          Console.Out.Flush()
                                          bediener.Stop()
                                          box.DialogResult = DialogResult.No
                                      Next
                                  End Sub
        bediener.Start()
        f.Close()
    End Sub
End Class
