Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Xml

''' <summary>
''' Bedient die Dialoge des Programms wie ein Benutzer: ein Zeitgeber auf dem Thread des Tests
''' trägt in einen offenen Dateidialog den vorgesehenen Namen ein und drückt dessen Knopf, und er
''' schließt jedes Meldungsfenster (mit Ja, sonst OK) und merkt sich dessen Text.
''' </summary>
Friend Class DialogBediener14
    Implements IDisposable

    ''' <summary>
    ''' WinForms timer, so its ticks also arrive while a modal dialog runs its own message loop and
    ''' Klick is still blocked inside the handler that opened the dialog.
    ''' </summary>
    Private ReadOnly uhr As New System.Windows.Forms.Timer()
    ''' <summary>
    ''' File names wait here in order, each paired with the dialog it belongs to, until that dialog
    ''' is actually on screen.
    ''' </summary>
    Private ReadOnly dateien As New Queue(Of KeyValuePair(Of FileDialog, String))
    Friend ReadOnly Meldungen As New List(Of String)
    ''' <summary>
    ''' Answer used for message boxes that offer more than an OK button; Yes unless a test sets it
    ''' otherwise.
    ''' </summary>
    Friend Antwort As DialogResult = DialogResult.Yes

    Friend Sub New()
        uhr.Interval = 30
        AddHandler uhr.Tick, AddressOf Ticken
        Testumgebung.NachrichtenschlangeAnlegen()
        uhr.Start()
    End Sub

    ''' <summary>Der nächste Dateidialog dlg bekommt den Namen pfad.</summary>
    Friend Sub Datei(ByVal dlg As FileDialog, ByVal pfad As String)
        dateien.Enqueue(New KeyValuePair(Of FileDialog, String)(dlg, pfad))
    End Sub

    ''' <summary>
    ''' Walks up the base types because GetField does not return private fields declared on a base
    ''' class. If no type has the field, it returns Nothing, which CType turns into 0
    ''' (MessageBoxButtons.OK) or a null Form.
    ''' </summary>
    Private Shared Function Feld(ByVal o As Object, ByVal name As String) As Object
        Dim t As Type = o.GetType()
        While t IsNot Nothing
            Dim f As FieldInfo = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If f IsNot Nothing Then Return f.GetValue(o)
            t = t.BaseType
        End While
        Return Nothing
    End Function

    Private Sub Ticken(ByVal sender As Object, ByVal e As EventArgs)
        ' Copied first because setting DialogResult closes the form and would change
        ' Application.OpenForms during the loop.
        Dim offen As New List(Of Form)
        For Each f As Form In Application.OpenForms
            offen.Add(f)
        Next
        For Each f As Form In offen
            ' At most one message box is answered per tick. The Return also holds back a waiting
            ' file dialog until no visible message box is left.
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                Meldungen.Add(CStr(Feld(f, "msgbox_text")))
                Dim knoepfe As MessageBoxButtons = CType(Feld(f, "msgbox_buttons"), MessageBoxButtons)
                If knoepfe = MessageBoxButtons.OK Then
                    f.DialogResult = DialogResult.OK
                Else
                    f.DialogResult = Antwort
                End If
                Return
            End If
        Next
        If dateien.Count > 0 Then
            ' Peek rather than Dequeue, so the name stays queued across ticks until the dialog's
            ' form exists and is visible.
            Dim dlg As FileDialog = dateien.Peek().Key
            Dim fenster As Form = CType(Feld(dlg, "form"), Form)
            If fenster IsNot Nothing AndAlso fenster.Visible Then
                Dim pfad As String = dateien.Dequeue().Value
                ' Typing into the name box and clicking the open/save button takes the same path a
                ' user would, so the dialog runs its own checks and then closes with that file
                ' name.
                CType(Feld(dlg, "fileNameComboBox"), ComboBox).Text = pfad
                CType(Feld(dlg, "openSaveButton"), Button).PerformClick()
            End If
        End If
    End Sub

    ''' <summary>Lässt die Nachrichten laufen, bis bedingung gilt (höchstens sekunden).</summary>
    Friend Shared Function Warten(ByVal bedingung As Func(Of Boolean), Optional ByVal sekunden As Integer = 30) As Boolean
        ' Polls every 10 ms with DoEvents so timers and dialogs keep running. The condition is
        ' checked once more after the deadline, so a condition that becomes true right at the
        ' timeout still counts.
        Dim ende As DateTime = DateTime.Now.AddSeconds(sekunden)
        While DateTime.Now < ende
            Application.DoEvents()
            If bedingung() Then Return True
            Thread.Sleep(10)
        End While
        Return bedingung()
    End Function

    Friend Sub Dispose() Implements IDisposable.Dispose
        uhr.Stop()
        uhr.Dispose()
    End Sub

    ''' <summary>
    ''' Das Hauptfenster (Standardinstanz, wie datenbank und inverterdb es benutzen) geladen, in
    ''' deutscher Kultur wie unter LANG=de_DE.
    ''' </summary>
    Friend Shared Function Hauptfenster() As frmPellaRix
        Testumgebung.Starten()
        ' Culture is set before the form is shown, so every later formatting of numbers and dates
        ' follows de-DE.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        ' Default instance, so all tests share one form and its state; the collection attribute
        ' below keeps them from running in parallel.
        Dim f As frmPellaRix = PellaRix.My.MyProject.Forms.frmPellaRix
        f.Show()
        Testumgebung.StartbildschirmAbwarten()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Eine Messdatei aus dem Ordner der Tests, in einen frischen Arbeitsordner kopiert.</summary>
    Friend Shared Function Messdatei(ByVal name As String, ByVal ordner As String) As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Climbs from the output folder toward the root until a folder holds the file. TrimEnd is
        ' needed because GetDirectoryName of a path ending in a separator returns the same folder.
        While dir IsNot Nothing AndAlso Not File.Exists(Path.Combine(dir, name))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Dim ziel As String = Path.Combine(ordner, name)
        File.Copy(Path.Combine(dir, name), ziel, True)
        Return ziel
    End Function

    ''' <summary>Ein Handler des Fensters, wie ihn ein Klick auslöst.</summary>
    Friend Shared Sub Klick(ByVal f As Object, ByVal handler As String)
        f.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(f, New Object() {f, EventArgs.Empty})
    End Sub

    Friend Shared Function Fensterliste() As String
        Dim l As New List(Of String)
        For Each fo As Form In Application.OpenForms
            l.Add(fo.GetType().Name & ":" & fo.Visible)
        Next
        Return String.Join(",", l)
    End Function

    Friend Shared Function Arbeitsordner() As String
        ' A fresh folder per call; the GUID in format N gives 32 hex digits without hyphens.
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "px14-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(ordner)
        Return ordner
    End Function

    ''' <summary>Wie ein Benutzer: "Messwerte einlesen", Datei wählen, warten bis geladen.</summary>
    Friend Sub Einlesen(ByVal f As frmPellaRix, ByVal sld As String)
        ' Reset first, because the shared form may still report the previous test's load as
        ' finished.
        f.einlesenOK = False
        ' Queued before the click, since the click opens the file dialog modally and only returns
        ' after the timer has filled it in.
        Datei(f.NeuDlg, sld)
        Klick(f, "btnMesswerte_einlesen_Click")
        ' Loaded means the flag is set and the load timer has stopped. On timeout, the message
        ' lists the messages seen, the open forms and the form's state.
        Assert.True(Warten(Function() f.einlesenOK AndAlso Not f.tmrStartLaden.Enabled), "Messdatei nicht geladen: " & String.Join(" | ", Meldungen) & " Fenster: " & Fensterliste() & " ok=" & f.einlesenOK & " tmr=" & f.tmrStartLaden.Enabled & " rows=" & f.table.Rows.Count & " datei=" & f.strDateiname & " offen=" & dateien.Count)
    End Sub
End Class

<Collection("PellaRix-Hauptfenster")>
Public Class ExportTests

    <Fact>
    Public Sub ExportSchreibtCsvXmlUndXlsWieDieTabelle()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim ordner As String = DialogBediener14.Arbeitsordner()
        Using b As New DialogBediener14()
            b.Einlesen(f, DialogBediener14.Messdatei("Vergleich1.sld", ordner))
            Assert.Equal(660, f.table.Rows.Count)

            f.cbcsv.Checked = True
            f.cbxml.Checked = True
            f.cbexcel.Checked = True
            Dim ziel As String = Path.Combine(ordner, "lauf.xls")
            b.Datei(f.SaveTableDlg, ziel)
            DialogBediener14.Klick(f, "btnexport_Click")
            ' Only the .xls is awaited. The .csv and .xml are read under the same base name and
            ' are expected to exist by then.
            Assert.True(DialogBediener14.Warten(Function() File.Exists(ziel)), "keine .xls: " & String.Join(" | ", b.Meldungen))

            ' CSV: Kopf, dann je Zeile Nummer;Zeit;Ptot;Tmes;
            Dim csv() As String = File.ReadAllLines(Path.Combine(ordner, "lauf.csv"))
            ' The header row is located by searching, because other lines come before it; ab > 0
            ' requires at least one of them.
            Dim ab As Integer = Array.FindIndex(csv, Function(z) z.StartsWith("Nr.;"))
            Assert.True(ab > 0)
            Assert.Equal("Nr.;Zeit;Ptot [W/m2];Tmes [C]", csv(ab))
            ' Lines after the header: with the header at index 3 and 664 lines in all, 664 − 3 − 1
            ' = 660, one per table row.
            Assert.Equal(660, csv.Length - ab - 1)
            Dim zeile As DataRow = f.table.Rows(100)
            Assert.Equal(zeile("Nummer") & ";" & CStr(zeile("Zeit")) & ";" & zeile("Ptot") & ";" & zeile("Tmes") & ";", csv(ab + 1 + 100))
            ' Checks the literal number and time text as well, so de-DE formatting of Zeit is
            ' pinned down and not only its match with the table.
            Assert.Equal("100;15.06.2025 15:54:00;" & zeile("Ptot") & ";" & zeile("Tmes") & ";", csv(ab + 1 + 100))

            ' XML: ein Daten-Element je Zeile der Tabelle
            Dim xml As New XmlDocument()
            xml.Load(Path.Combine(ordner, "lauf.xml"))
            Dim daten As XmlNodeList = xml.SelectNodes("/Sicherung/Daten")
            Assert.Equal(660, daten.Count)
            ' Unlike the .xls, the XML keeps row 0, so element 100 is Nummer 100.
            Assert.Equal("100", daten(100).Attributes("Nummer").Value)
            Assert.Equal(CStr(zeile("Ptot")), daten(100).Attributes("Ptot").Value)
            Assert.Equal(CStr(zeile("Tmes")), daten(100).Attributes("Tmes").Value)

            ' XLS (Excel-Stellvertreter): Kopfzeile, dann die Zeilen ohne Nummer 0, mit Tabs
            Dim xls() As String = File.ReadAllLines(ziel)
            Assert.Equal("Nr." & vbTab & "Zeit" & vbTab & "Ptot [W/m2]" & vbTab & "Tmes [C]", xls(0))
            ' Header plus 659 rows without Nummer 0 gives 660 lines. So xls(100) holds Nummer 100:
            ' xls(1) is Nummer 1.
            Assert.Equal(660, xls.Length)
            Assert.Equal("100" & vbTab & "15.06.2025 15:54:00" & vbTab & zeile("Ptot") & vbTab & zeile("Tmes"), xls(100))
        End Using
    End Sub

    ''' <summary>
    ''' Nach dem Berechnen nennt der Kopf der CSV die Spalten jeder Zeile, in ihrer Reihenfolge.
    ''' </summary>
    <Fact>
    Public Sub BerechneteCsvPasstZumKopf()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim ordner As String = DialogBediener14.Arbeitsordner()
        Using b As New DialogBediener14()
            b.Einlesen(f, DialogBediener14.Messdatei("Vergleich1.sld", ordner))
            Dim db As New datenbank()
            db.NameSuchen("SW 235P")
            f.Register.SelectedIndex = 3
            ' The calculation runs on tab index 3 after a datenbank instance has looked up the
            ' module name; berechnetOK confirms it succeeded.
            DialogBediener14.Klick(f, "btnBerechnung_Click_1")
            Assert.True(f.berechnetOK)
            f.cbcsv.Checked = True
            f.cbxml.Checked = False
            f.cbexcel.Checked = False
            b.Datei(f.SaveTableDlg, Path.Combine(ordner, "lauf.xls"))
            ' The .csv is read without waiting, which relies on the export handler having written
            ' it before Klick returns.
            DialogBediener14.Klick(f, "btnexport_Click")
            Dim csv() As String = File.ReadAllLines(Path.Combine(ordner, "lauf.csv"))
            Dim ab As Integer = Array.FindIndex(csv, Function(z) z.StartsWith("Nr.;"))
            Assert.Equal("Nr.;Zeit;Ptot [W/m2];Tmes [C];Tmod [C];Umpp [V];Impp [A];Pmpp [W];Pout [W]", csv(ab))
            Dim r As DataRow = f.table.Rows(100)
            ' Nine values per row in header order. The column headed Pout [W] comes from the table
            ' column Pmppv.
            Assert.Equal(String.Join(";", r("Nummer"), CStr(r("Zeit")), r("Ptot"), r("Tmes"), r("Tmod"), r("Umpp"), r("Impp"), r("Pmpp"), r("Pmppv")), csv(ab + 1 + 100))
        End Using
    End Sub

    <Fact>
    Public Sub ExportInGesperrtenOrdnerZeigtDieMeldung()
        Dim f As frmPellaRix = DialogBediener14.Hauptfenster()
        Dim ordner As String = DialogBediener14.Arbeitsordner()
        Using b As New DialogBediener14()
            b.Einlesen(f, DialogBediener14.Messdatei("Vergleich1.sld", ordner))
            ' Ein Ordner, in den auch root nichts schreiben kann.
            Dim gesperrt As String = "/proc"
            f.cbcsv.Checked = True
            f.cbxml.Checked = False
            f.cbexcel.Checked = False
            ' Cleared so that any message from loading cannot be taken for the export's message.
            b.Meldungen.Clear()
            b.Datei(f.SaveTableDlg, Path.Combine(gesperrt, "lauf.xls"))
            DialogBediener14.Klick(f, "btnexport_Click")
            Assert.True(DialogBediener14.Warten(Function() b.Meldungen.Count > 0))
            ' The expected text is message 403 in the program's current language.
            Assert.Equal(PellaRix.Module1.res.Read_ResX(PellaRix.Module1.language, 403), b.Meldungen(0))
            Assert.False(File.Exists(Path.Combine(gesperrt, "lauf.csv")))
        End Using
    End Sub
End Class
