Imports System.IO
Imports System.Reflection
Imports SysaVo.ChartFX
Imports SysaVo.ChartFX.Base

' Mono's WinForms (ResXResourceReader, form construction, fonts) is not thread-safe: test classes
' that build the program's forms at the same time failed now and then, so they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Was jeder Test des Programms braucht: er beginnt hinter der Lizenzprüfung des Diagramms
''' (der Test legt selbst eine ChartLicense in RegistryLicenseProvider.CachedLicense), und das
''' Programm findet seine Dateien (info.txt, speicherort.txt, ressourcen\, kennlinienDB.xml) im
''' Ordner von Application.ExecutablePath. Unter dotnet test ist das der Ordner des Testhosts;
''' dorthin werden die fehlenden Dateien aus dem Ausgabeordner der Tests gelegt und nach dem
''' Lauf wieder entfernt.
''' </summary>
Friend Module Testumgebung
    Private ReadOnly angelegt As New List(Of String)
    <ThreadStatic> Private anker As Control
    Private bereit As Boolean = False

    Friend Sub Starten()
        Dim feld As FieldInfo = GetType(RegistryLicenseProvider).GetField("CachedLicense", BindingFlags.Static Or BindingFlags.NonPublic)
        feld.SetValue(Nothing, New ChartLicense(GetType(Chart)))
        ProgrammordnerBereitstellen()
        UhrsaetzeNeu()
        StartbildschirmAbwarten()
    End Sub

    ''' <summary>
    ''' Die Uhrensätze der Zeitregistrierung beginnen jetzt: ein Test lädt innerhalb des
    ''' Auswertezeitraums, wie alt die Sätze früherer Läufe auf diesem Rechner auch sind.
    ''' </summary>
    Private Sub UhrsaetzeNeu()
        Dim oKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\PellaRix2")
        For Each name As String In oKey.GetValueNames()
            oKey.DeleteValue(name, False)
        Next
        oKey.Close()
    End Sub

    ''' <summary>
    ''' Wartet, bis der Startbildschirm zu ist, den PellaRix_load auf seinem eigenen Thread
    ''' (Thread1) zeigt. Monos X11-Treiber hat eine Schreibmarke für alle Threads: malt der
    ''' Startbildschirm, während ein Textfeld auf dem Thread des Tests seine Schreibmarke anlegt
    ''' oder entfernt, stürzt der Testhost in XDrawLine ab. Nach jedem Zeigen des Hauptfensters.
    ''' </summary>
    Friend Sub StartbildschirmAbwarten()
        Dim t As Threading.Thread = Thread1
        If t IsNot Nothing Then t.Join(TimeSpan.FromSeconds(30))
    End Sub

    ''' <summary>
    ''' Legt die Nachrichtenschlange des Threads an (mit dem Griff eines unsichtbaren Steuerelements),
    ''' bevor ein Test dort einen Zeitgeber startet, der Meldungsfenster schließt. Monos X11-Treiber
    ''' parkt einen Zeitgeber, dessen Thread noch keine Schlange hat, und gibt ihn dem Thread, der
    ''' als nächster ein Fenster aktiviert, auch einem anderen (dem Startbildschirm eines früheren
    ''' Tests): endet der, tickt der Zeitgeber nie, und die Meldung des Tests bleibt für immer offen.
    ''' </summary>
    Friend Sub NachrichtenschlangeAnlegen()
        If anker Is Nothing Then
            anker = New Control()
            Dim griff As IntPtr = anker.Handle
        End If
    End Sub

    Private Sub ProgrammordnerBereitstellen()
        If bereit Then Return
        bereit = True
        Dim quelle As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)
        Dim ziel As String = Path.GetDirectoryName(Application.ExecutablePath)
        If String.Equals(quelle, ziel, StringComparison.Ordinal) Then Return
        For Each datei As String In {"info.txt", "speicherort.txt", "kennlinienDB.xml"}
            Kopieren(Path.Combine(quelle, datei), Path.Combine(ziel, datei))
        Next
        Dim ordner As String = Path.Combine(ziel, "ressourcen")
        Directory.CreateDirectory(ordner)
        angelegt.Add(ordner)
        For Each datei As String In Directory.GetFiles(Path.Combine(quelle, "ressourcen"))
            Kopieren(datei, Path.Combine(ordner, Path.GetFileName(datei)))
        Next
        ' Die Datei, die die Updateprüfung im Programmordner ablegt, geht mit.
        angelegt.Add(Path.Combine(ziel, "MVDOWN.txt"))
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf Aufraeumen
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf Aufraeumen
    End Sub

    Private Sub Kopieren(ByVal von As String, ByVal nach As String)
        File.Copy(von, nach, True)
        angelegt.Add(nach)
    End Sub

    Private Sub Aufraeumen(ByVal sender As Object, ByVal e As EventArgs)
        For i As Integer = angelegt.Count - 1 To 0 Step -1
            Try
                If File.Exists(angelegt(i)) Then File.Delete(angelegt(i)) Else If Directory.Exists(angelegt(i)) Then Directory.Delete(angelegt(i), True)
            Catch
            End Try
        Next
        angelegt.Clear()
    End Sub
End Module
