' Reads logged samples from a measuring device over a serial port, decodes them and saves them as
' a tab-separated .sld file that the main window then reloads. Control runs lese → auswerten →
' dateischreiben → pruefen, then the inmacladen delegate and dateiladen. All of these share
' form-level state: the dteinlesen and dtauswertung tables, the parsed device fields (deviceid,
' Version, versionjahr, seriennummer, Intervall, valuecount), the start and end dates, and
' filename. That is why filename must already be set, for example by speichern, before a read-out
' reaches dateischreiben. btnbeenden cancels a read-out at any point and hands control back to
' frmPellaRix.
Imports System.Resources
Imports System.Math
Partial Public Class SLMRead
    Inherits System.Windows.Forms.Form



#Region "Unterbrechung Einlesen Zeiten"


    ''' <summary>
    ''' Abbrechen einlesen und den HIDinterface zurücksetzen, Fenster schließen und Haupfenster wieder normal zur Verfügung stellen.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnbeenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnbeenden.Click
        ' Abort may throw, for example when the thread was never started or has already ended, so
        ' any exception is swallowed and the cleanup below still runs.
        Try
            Thread1.Abort() 'beendet den thread

        Catch ex As Exception

        End Try

        ' Puts the main window's read-out button back to its idle colour before both the serial
        ' and the HID connection are released.
        frmPellaRix.btnMeltevo_auslesen.BackColor = Color.FromArgb(255, 255, 170)
        SerialPort1.Close() 'port close wenn man offen hat
        ' The HID device is reset before it is closed, and both results go into the shared status
        ' field.
        status = HidUart_Reset(intdeviceID) 'usb rücksetzen open
        status = HidUart_Close(intdeviceID) ' usb schließen close
        ' The main form is updated after this form closes; turning its buttons off and then on
        ' leaves them in their enabled state.
        Me.Close() 'fenster wird geschlossen
        frmPellaRix.lblStatus_Anzeige.Text = res.Read_ResX(language, 461)
        frmPellaRix.buttonKickOff() 'buttons aus
        frmPellaRix.buttonKickOn() 'buttons an
        frmPellaRix.BringToFront()
    End Sub

#End Region

#Region "vom SLM-Variante 1"
    ''' <summary>
    ''' Datei öffnen zum Speichern
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function speichern() As String
        ' Asks for the .sld target file and stores the choice in the shared filename field, which
        ' dateischreiben later writes to.
        Dim SFD As New System.Windows.Forms.SaveFileDialog() 'Neues Dialogfentser öffnen
        Dim sr As New Quateto.StringRes 'neue Referenz
        Dim strPath As String
        Dim strFilename As String = sr.Read_ResX(language, 339) 'Das SLD - File auswählen und speichern 
        SFD.InitialDirectory = speicherort
        SFD.Filter = " (*.sld)|*.sld" 'die *.sld Dateien anzeigen lassen
        SFD.Title = strFilename

        ' On OK the path is returned and this form is brought back to the front. On cancel nothing
        ' is assigned, so the function returns Nothing after the form is closed and the main
        ' window re-enabled.
        If SFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then 'öffnet das Browserfenster
            filename = SFD.FileName
            strPath = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) 'setzt die kurzform wenn abgebrochen wurde
            Me.BringToFront()
            Return filename
        Else
            MsgBox(sr.Read_ResX(language, 340), , Nothing)
            Me.Close() 'Fenster beenden oder nach vorne bringen
            frmPellaRix.buttonKickOn() 'die Menüeinträge un aufklappbar machen
            frmPellaRix.BringToFront() ' ins Zentrum
        End If


    End Function
    ''' <summary>
    ''' Lesen vom Meltevo
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub lese()
        ' The outer Try exists only so that the Finally closes the port and raises the form
        ' whether reading succeeds or fails.
        Try
            Try
                ' Both tables are emptied so that a second read-out does not append to the rows or
                ' evaluation of the previous one.
                dteinlesen.Reset() 'Tabelle leeren bzw. neu anlegen
                dtauswertung.Reset() 'Tabelle für die auswertung anlegen

                ' Rows are later filled through the column strEingelesen, so that column must
                ' exist once dterstellen has run.
                dterstellen()

                ' The port name and speed are taken from the combo box and the baudrate field only
                ' when opening. A port that is already open keeps its earlier settings.
                If SerialPort1.IsOpen = False Then 'Einen Port auswählen immer vor der Verbindung
                    port = cboPorts.Text
                    SerialPort1.BaudRate = baudrate 'auswahl der Übertragungsgeschwindigkeit
                    SerialPort1.PortName = port
                    SerialPort1.Open()
                    ReadResult.AppendText("Port : " & SerialPort1.IsOpen & vbCrLf)
                    ReadResult.AppendText(res.Read_ResX(language, 338) & "... ")
                End If
                ' Sends the command line that starts the device's transmission; each line the
                ' device sends back is then read below.
                SerialPort1.WriteLine("O")
                ReadResult.AppendText(vbCrLf & "" & res.Read_ResX(language, 341) & vbCrLf)
                ReadResult.AppendText(vbCrLf & "" & res.Read_ResX(language, 342) & vbCrLf)
                Do
                    Dim tabellenzeile As DataRow
                    tabellenzeile = dteinlesen.NewRow 'definiert aus der Klasse datarow
                    'mit jedem Zuruf vom Meltevo einmal ausgeben..
                    ReadResult.AppendText(".")
                    ' If no line arrives within 3000 ms, ReadLine throws a TimeoutException, which
                    ' leaves the loop and lands in the Catch below.
                    SerialPort1.ReadTimeout = 3000 ' zeitüberschreiten einlesen setzen
                    tabellenzeile.Item("strEingelesen") = SerialPort1.ReadLine '  einlesen einer Zeile vom Meltevo
                    zeile = tabellenzeile.Item("strEingelesen")
                    ' ende is 1 only when "E" is the second character of the line, the same
                    ' position that auswerten uses as the record type.
                    ende = zeile.IndexOf("E")
                    dteinlesen.Rows.Add(tabellenzeile) 'fülen der Tabelle mit den Zeilendaten
                Loop Until ende = 1 And dteinlesen.Rows.Count > 5
                ReadResult.AppendText(vbCrLf & "" & res.Read_ResX(language, 343) & " " & vbCrLf & res.Read_ResX(language, 344))
                ' The baud rate is passed on because auswerten chooses its parsing rules by
                ' transmission speed.
                auswerten(dteinlesen, baudrate)

            Catch ex As Exception
                ' The error text is shown only while merken is True, and the flag is then cleared,
                ' so later failures leave the output box unchanged.
                If merken Then
                    merken = False
                    ReadResult.Text = res.Read_ResX(language, 345) & "1"
                End If
            End Try
        Finally
            ' Closing here also runs after auswerten, so the port is free again when the
            ' evaluation has finished.
            SerialPort1.Close()
            Me.BringToFront()
        End Try
    End Sub
    ''' <summary>
    ''' Das File schreiben
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub dateischreiben()
        ' Writes the .sld file only if pruefen accepts the device number, formed as versionjahr
        ' followed by seriennummer.
        Try
            Dim neu As String = versionjahr & seriennummer
            ' pruefen works on its own new frmPellaRix instance and may show dialogs. When it
            ' returns False, the form closes and no file is written.
            Dim freigeschaltet As Boolean = pruefen(neu)
            If freigeschaltet = True Then
                Dim day, TimeInMinutes, hohlerStart, anzahlMinuten As String
                Dim tabZeile As DataRow
                Dim startm, endm, endZeit As String
                Dim leerzeile As Integer
                ' hohlerStart holds the start date as text. If it compares equal to "00:00:00",
                ' the start is computed again from aktuellesDatum, and a fixed fallback text is
                ' used if it is still unset.
                hohlerStart = startdatum.Date
                If hohlerStart.Equals("00:00:00") Then
                    startdatum = startDatumermitteln(aktuellesDatum, CInt(Intervall), d)
                    hohlerStart = startdatum.Date
                    If hohlerStart.Equals("00:00:00") Then
                        hohlerStart = "10.10.2010"
                    End If
                End If
                ' Hours and minutes are padded to two digits, so 7 h 5 min becomes "07:05" in the
                ' Zeit lines.
                TimeInMinutes = startdatum.Minute
                If TimeInMinutes.Length = 1 Then
                    TimeInMinutes = "0" & TimeInMinutes
                End If

                startm = startdatum.Hour
                If startm.Length = 1 Then
                    startm = "0" & startm
                End If

                ' Despite its name, anzahlMinuten holds the start time as HH:mm text, not a count
                ' of minutes.
                anzahlMinuten = startm & ":" & TimeInMinutes

                day = datumende.Date
                TimeInMinutes = datumende.Minute
                If TimeInMinutes.Length = 1 Then
                    TimeInMinutes = "0" & TimeInMinutes
                End If

                endm = datumende.Hour
                If endm.Length = 1 Then
                    endm = "0" & endm
                End If

                endZeit = endm & ":" & TimeInMinutes
                ' Creates or overwrites the file chosen in speichern. The header lines and blank
                ' lines below give the fixed layout that is written before the data.
                sw = New System.IO.StreamWriter(filename) 'Datei erstellen
                sw.WriteLine("SLM" & deviceid)
                sw.WriteLine("Version " & Version)
                sw.WriteLine("Gerätenummer" & vbTab & versionjahr & seriennummer)
                ' Writes four empty lines, for i = 0 to 3.
                For leerzeile = 0 To 3
                    sw.WriteLine()
                Next
                sw.WriteLine("Start")
                sw.WriteLine("Datum" & vbTab & hohlerStart)
                sw.WriteLine("Zeit" & vbTab & anzahlMinuten)
                sw.WriteLine()
                sw.WriteLine("Ende")
                sw.WriteLine("Datum" & vbTab & day)
                sw.WriteLine("Zeit" & vbTab & endZeit)
                sw.WriteLine()
                sw.WriteLine("Intervall" & vbTab & Intervall)
                sw.WriteLine()
                sw.WriteLine()
                sw.WriteLine()
                ' Three tab-separated header rows name the two data columns: total irradiance Ptot
                ' in W/m2 and temperature Tmes in °C.
                sw.WriteLine("Titel" & vbTab & "Einstahlung" & vbTab & "Temperatur")
                sw.WriteLine("Formelzeichen" & vbTab & "Ptot" & vbTab & "Tmes")
                sw.WriteLine("Einheit" & vbTab & "W/m2" & vbTab & "°C")
                sw.WriteLine("Mittelwert")
                sw.WriteLine("Messdaten")
                tabZeile = dtauswertung.NewRow
                ' Each evaluated sample becomes one line: a tab, the Ptotal value, a tab, then the
                ' temperature. Rows come out in the order auswerten added them.
                For Each tabZeile In dtauswertung.Rows

                    sw.WriteLine(vbTab & tabZeile.Item("dblPtotal") & vbTab & tabZeile.Item("dblTemperatur"))
                Next

                sw.Close()

                Try
                    ' Invoke runs the inmacladen delegate on this form's UI thread so that the
                    ' written file is loaded back. Any failure there is ignored.
                    Me.Invoke(inmacladen) ''ich habe die Datei geschrieben jetzt kann sie zurückgeladen werden
                Catch ex As Exception

                End Try

            Else
                ' When the device number is not accepted, only this form closes; the file is not
                ' created.
                Me.Close()
                Return
            End If

        Catch ex As Exception
            MessageBox.Show(res.Read_ResX(language, 346) & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the device number through a fresh frmPellaRix and its time checks. codefrage
    ''' returning True skips the time checks entirely. Otherwise ZeitPruefer2 and then
    ''' ZeitPruefer1(True) must both succeed. Each failure shows a message, resets that instance's
    ''' flags, counters and tables, sets the shared Intervall to 0 and returns False.
    ''' </summary>
    Function pruefen(ByVal macNo As String) As Boolean
        ' frmPellaRix below is this new local instance, so the flags and tables reset here belong
        ' to it.
        Dim frmPellaRix As New frmPellaRix
        Dim status As Boolean
        ' status here is a local Boolean, separate from the status field that btnbeenden sets from
        ' the HID calls.
        status = frmPellaRix.codefrage(macNo)

        ' False from codefrage leads into the time checks below instead of rejecting the device
        ' straight away.
        If status = False Then 'False heisst dass der Meltevo schon nach Zeit fragt
            Dim zeit As Boolean
            zeit = frmPellaRix.ZeitPruefer2() 'Zeit vom Meltevo holen
            If zeit = False Then
                MessageBox.Show(res.Read_ResX(language, 317) & vbLf & res.Read_ResX(language, 297) & vbLf & res.Read_ResX(language, 298), res.Read_ResX(language, 313), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                frmPellaRix.einlesenOK = False
                frmPellaRix.berechnetOK = False
                frmPellaRix.dayCounter = 0
                frmPellaRix.pageCounter = 0
                frmPellaRix.smaltable.Clear()
                frmPellaRix.table.Clear()
                frmPellaRix.resultAllTable.Clear()
                frmPellaRix.resultPartTable.Clear()
                ' Intervall is a field of this form rather than of the local instance, so this
                ' reset affects the interval used by later start and end date calculations.
                Intervall = 0 ' Intervall rücksetzen
                frmPellaRix.menAnz.Enabled = False
                Return False
            Else
                Dim Zeitset As Boolean

                ' Runs only when ZeitPruefer2 succeeded. If this second check fails, the same
                ' resets are made and Zeitsetzer2 is called in addition.
                Zeitset = frmPellaRix.ZeitPruefer1(True)
                If Zeitset = False Then
                    MessageBox.Show(res.Read_ResX(language, 318) & " " & macNo & " " & res.Read_ResX(language, 319) & vbLf & res.Read_ResX(language, 297) & vbLf & res.Read_ResX(language, 298), res.Read_ResX(language, 313), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    frmPellaRix.einlesenOK = False
                    frmPellaRix.berechnetOK = False
                    frmPellaRix.dayCounter = 0
                    frmPellaRix.pageCounter = 0
                    frmPellaRix.smaltable.Clear()
                    frmPellaRix.table.Clear()
                    frmPellaRix.resultAllTable.Clear()
                    frmPellaRix.resultPartTable.Clear()
                    Intervall = 0 ' Intervall rücksetzen
                    frmPellaRix.menAnz.Enabled = False
                    frmPellaRix.Zeitsetzer2() 'zurücksetzen und wirkungtaste mit EEPROM sowie Temperatureinheit 
                    Return False
                End If
            End If
        End If

        ' Reached only on success. The menu and buttons being enabled belong to the local instance
        ' created above.
        frmPellaRix.menAnz.Enabled = True
        frmPellaRix.buttonKickOn() 'Buttons einschalten
        Return True 'für den nächsten Schritt
    End Function
    ''' <summary>
    ''' auswerten der Tabelle, dass Resultat füllen
    ''' </summary>
    ''' <param name="einlesetabelle"></param>
    ''' <param name="baud"></param>
    ''' <remarks></remarks>
    Public Sub auswerten(ByVal einlesetabelle As DataTable, ByVal baud As Integer)
        Try

            ' zaehlerT counts "T" lines and r counts "D" data lines. r later drives the start and
            ' end date calculations.
            Dim zaehlerT As Integer = 0
            Dim r As Integer = 0
            ' rbzaehler and boolrb are module globals: a second read-out in the same session went on
            ' counting from the first one and rewound its start too far, so both start afresh here.
            rbzaehler = 0
            boolrb = False
            Dim intTemperatur As Integer
            Dim stellen As Integer
            Dim tabZeile As DataRow
            Dim Zeile2 As DataRow
            Dim dezimal As Decimal
            ' At 4800 baud, records are read without header or timestamp handling, and the start
            ' time is computed backwards from aktuellesDatum.
            If baud = 4800 Then
                tabZeile = einlesetabelle.NewRow
                Dim nZeile As DataRow


                For Each tabZeile In einlesetabelle.Rows ' Anzahl der Zeilen ermitteln
                    nZeile = dtauswertung.NewRow
                    tmp = tabZeile("strEingelesen") ' wenn nicht dann keine Werte
                    ' Lines of five characters or fewer are skipped. In every other line, the
                    ' character at index 1 selects the record type.
                    If tmp.Length > 5 Then ' Eingrenzung auf Datenzeilen über 5 Zeichen


                        ' This is the same position that lese tests for "E" when deciding to stop
                        ' reading.
                        auswahl = tmp.Substring(1, 1)
                        Select Case auswahl
                            Case "S" 'Seriennummer
                                ' In an "S" line, four hex digits from index 6 become a decimal
                                ' string. Its first two digits go to Version and digits three and
                                ' four to versionjahr; for example, hex 0D1B is 3355, giving
                                ' Version "33" and versionjahr "55".
                                deviceid = tmp.Substring(2, 4)
                                vers = CDec("&H" & tmp.Substring(6, 4))
                                versionjahr = vers.Substring(2, 2)
                                Version = vers.Substring(0, 2)
                                ' The serial number is hex converted to decimal and left-padded to
                                ' four characters; for example, "001F" becomes 31 and then "0031".
                                seriennummer = CDec("&H" & tmp.Substring(10, 4))
                                While seriennummer.Length <> 4
                                    seriennummer = "0" & seriennummer
                                End While
                            Case "V"

                            Case "D"
                                Try
                                    r = r + 1
                                    ' In a "D" line, the three hex digits from index 2 are the
                                    ' irradiance; for example, "3E8" is 1000 W/m2. The three hex
                                    ' digits from index 5 are the temperature in tenths of a
                                    ' degree.
                                    ptotal = tmp.Substring(2, 3)
                                    decptotal = "&H" & ptotal
                                    temperatur = tmp.Substring(5, 3)
                                    stellen = "&H" & temperatur.Substring(0, 1)
                                    intTemperatur = "&H" & temperatur
                                    Dim tempostr As String = Convert.ToString(intTemperatur, 2)
                                    ' A 12-bit value with the top bit set, from 0x800 upwards, is
                                    ' negative. The bits are inverted using "4" as a swap
                                    ' placeholder, then one is added and the sign flipped.
                                    ' Assuming Bin2Dec reads the bit string as binary, "FF6" gives
                                    ' 111111110110, then 1001 = 9, plus one is 10, and the result
                                    ' is -1.0 °C.
                                    If tempostr.StartsWith("1") And tempostr.Length = 12 Then
                                        tempostr = Replace(tempostr, "0", "4")
                                        tempostr = Replace(tempostr, "1", "0")
                                        tempostr = Replace(tempostr, "4", "1")
                                        dezimal = Bin2Dec(tempostr)
                                        dezimal += 1
                                        dectemperatur = dezimal
                                        dectemperatur = dectemperatur * -1
                                    Else
                                        ' Non-negative values are used as is; for example, "0E6"
                                        ' is 230, which is stored as 23.0 °C.
                                        dectemperatur = "&H" & temperatur
                                    End If
                                    nZeile.Item("dblTemperatur") = dectemperatur / 10
                                    nZeile.Item("dblPtotal") = decptotal
                                    dtauswertung.Rows.Add(nZeile)
                                    notfalltemp = Convert.ToDouble(dectemperatur / 10)
                                    notfallptot = Convert.ToInt32(decptotal)
                                Catch ex As Exception
                                    nZeile.Item("dblTemperatur") = notfalltemp
                                    nZeile.Item("dblPtotal") = notfallptot
                                    dtauswertung.Rows.Add(nZeile)
                                End Try
                            Case "I"
                                ' In an "I" line, one hex digit at index 2 gives zeitbasis, and
                                ' two hex digits from index 3 give Intervall; for example, "0A" is
                                ' 10 and "3C" is 60.
                                zeitbasis = "&H" & tmp.Substring(2, 1)
                                Intervall = CDec("&H" & tmp.Substring(3, 2))
                            Case "E"
                                ' At the end record, valuecount takes the data-line count, and
                                ' Gesamtminuten is that count times Intervall; for example, 144
                                ' lines at 10 gives 1440.
                                valuecount = r
                                Gesamtminuten = CDbl(valuecount) * CDbl(Intervall)
                                ' Der Aufruf dafür erfolgt unten, da die Anzahl Enries zuerst rückwärts gezählt werden muss
                            Case "T"  ' Timestamp
                                ' obsolet, wird nicht mehr gebraucht, zumindest nicht für die Rückwärtzsrechnung

                        End Select
                    End If

                Next 'Zeilenweise an Tabelle anhängen

                ' The start date is calculated after the loop, once r holds the final number of
                ' data lines.
                startdatum = startDatumermitteln(aktuellesDatum, CInt(Intervall), r)

                ' At this speed the end of the recording is taken to be the current time.
                datumende = DateTime.Now

                dateischreiben()

            End If

            ' The faster speeds also handle header, "P" and "T" records and can derive the end
            ' time from the device's own timestamp.
            If baud = 19200 Or baud = 38400 Or baud = 115200 Then
                Zeile2 = einlesetabelle.NewRow
                Dim nZeile2 As DataRow


                For Each Zeile2 In einlesetabelle.Rows ' Anzahl der Zeilen ermitteln
                    nZeile2 = dtauswertung.NewRow
                    tmp = Zeile2("strEingelesen") ' wenn nicht dann keine Werte
                    If tmp.Length > 5 Then ' Eingrenzung auf Datenzeilen über 5 Zeichen
                        ' Strips any leading noise so that "S" sits at index 1. For example,
                        ' "xx#S…" has S at index 3, so two characters are removed, leaving "#S…".
                        If tmp.IndexOf("S") > -1 Then
                            tmp = tmp.Remove(0, tmp.IndexOf("S") - 1)
                        End If

                        ' rbzaehler counts every long line up to and including the first "T" line.
                        ' It sets how far the timestamp is rewound below.
                        If zaehlerT < 1 Then
                            rbzaehler = rbzaehler + 1
                        End If
                        auswahl = tmp.Substring(1, 1)
                        Select Case auswahl
                            Case "S" 'Seriennummer
                                deviceid = tmp.Substring(2, 4)
                                vers = CDec("&H" & tmp.Substring(6, 4))
                                versionjahr = vers.Substring(2, 2)
                                Version = vers.Substring(0, 2)
                                seriennummer = CDec("&H" & tmp.Substring(10, 4))
                                While seriennummer.Length <> 4
                                    seriennummer = "0" & seriennummer
                                End While
                            Case "V"

                            Case "P"
                                ' A "P" line is read at fixed offsets: four hex digits from index
                                ' 2, two from index 20, and the two characters at index 28. "01"
                                ' or "02" in that last field enables the timestamp rewind.
                                intEPROMsize = "&H" & tmp.Substring(2, 4)
                                intAnzahlEPROM = "&H" & tmp.Substring(20, 2)
                                strrb = tmp.Substring(28, 2)
                                ' boolrb only ever becomes True here and is not cleared again
                                ' during this pass, so one matching "P" line is enough.
                                If strrb.Equals("01") Or strrb.Equals("02") Then
                                    boolrb = True
                                End If
                            Case "D"

                                Try
                                    ' The decoding is the same as in the 4800-baud branch, except
                                    ' that the fallback values are saved before the row is added.
                                    r = r + 1
                                    ptotal = tmp.Substring(2, 3)
                                    decptotal = "&H" & ptotal
                                    temperatur = tmp.Substring(5, 3)
                                    stellen = "&H" & temperatur.Substring(0, 1)
                                    intTemperatur = "&H" & temperatur
                                    Dim tempostr As String = Convert.ToString(intTemperatur, 2)
                                    If tempostr.StartsWith("1") And tempostr.Length = 12 Then
                                        tempostr = Replace(tempostr, "0", "4")
                                        tempostr = Replace(tempostr, "1", "0")
                                        tempostr = Replace(tempostr, "4", "1")
                                        dezimal = Bin2Dec(tempostr)
                                        dezimal += 1
                                        dectemperatur = dezimal
                                        dectemperatur = dectemperatur * -1
                                    Else
                                        dectemperatur = "&H" & temperatur
                                    End If
                                    ' These become the values reused by the Catch if a later "D"
                                    ' line fails to parse.
                                    notfalltemp = Convert.ToDouble(dectemperatur / 10)
                                    notfallptot = Convert.ToInt32(decptotal)
                                    Dim tmpdbl As Decimal = dectemperatur / 10
                                    nZeile2.Item("dblTemperatur") = dectemperatur / 10
                                    nZeile2.Item("dblPtotal") = decptotal

                                    dtauswertung.Rows.Add(nZeile2)
                                Catch ex As Exception
                                    nZeile2.Item("dblTemperatur") = notfalltemp
                                    nZeile2.Item("dblPtotal") = notfallptot
                                    dtauswertung.Rows.Add(nZeile2)
                                End Try
                            Case "I"
                                zeitbasis = "&H" & tmp.Substring(2, 1)
                                Intervall = CDec("&H" & tmp.Substring(3, 2))

                            ' Records valuecount for startDatumermitteln, which uses it only when
                            ' it is not zero.
                            Case "E"
                                valuecount = r
                                Gesamtminuten = CDbl(valuecount) * CDbl(Intervall)
                                ' Der Aufruf dafür erfolgt unten, da die Anzahl Enries zuerst rückwärts gezählt werden muss
                            Case "T"  ' Timestamp
                                ' Only the first "T" line sets startdatum; later ones merely
                                ' increase zaehlerT.
                                If zaehlerT = 0 Then
                                    ' The twelve digits from index 2 are read in pairs as day,
                                    ' month, two-digit year, hour, minute and second. They are
                                    ' rebuilt as "dd.MM.yy HH:mm:ss" text.
                                    timestamp = tmp.Substring(2, 12)
                                    endTage = timestamp.Substring(0, 2)
                                    endmonat = timestamp.Substring(2, 2)
                                    endjahr = timestamp.Substring(4, 2)
                                    endstunde = timestamp.Substring(6, 2)
                                    endminute = timestamp.Substring(8, 2)
                                    endsekunde = timestamp.Substring(10, 2)
                                    enddatum = endTage & "." & endmonat & "." & endjahr
                                    zeit = endstunde & ":" & endminute & ":" & endsekunde
                                    ' The string is converted to DateTime using the current
                                    ' culture's date format.
                                    startdatum = enddatum & " " & zeit ' in allen lese formaten Notwendig

                                    ' The rewind happens only when the "P" flag is set and data
                                    ' lines came before the timestamp.
                                    If boolrb = True And r > 0 Then
                                        If CDbl(Intervall) = 10 Then

                                            ' The loop runs rbzaehler − 2 times. With rbzaehler 7
                                            ' there are 5 steps, which is 50 seconds back at
                                            ' Intervall 10, or 30 minutes back at Intervall 6. An
                                            ' Intervall of 10 is treated as seconds.
                                            For i = 0 To rbzaehler - 3
                                                startdatum = startdatum.AddSeconds(-10)
                                            Next

                                        Else

                                            For i = 0 To rbzaehler - 3
                                                startdatum = startdatum.AddMinutes(CInt(Intervall) * -1)
                                            Next
                                        End If

                                    End If
                                    zaehlerT = zaehlerT + 1
                                Else
                                    zaehlerT = zaehlerT + 1
                                End If

                            Case "C" ' Header
                        End Select


                    End If

                Next 'Zeilenweise an Tabelle anhängen

                ' Without any "T" line the end is set to now and the start is counted backwards
                ' from it. With a "T" line the end is counted forwards from the timestamp by
                ' endDatumermitteln.
                If zaehlerT = 0 Then
                    datumende = DateTime.Now


                    ' valuecount, set by an "E" line, takes precedence over r inside
                    ' startDatumermitteln.
                    startdatum = startDatumermitteln(datumende, CInt(Intervall), r)

                    dateischreiben()

                Else
                    ' dateEnde keeps a copy of the computed end alongside datumende.
                    datumende = endDatumermitteln(startdatum, CInt(Intervall), r)
                    dateEnde = datumende

                    dateischreiben()
                End If

            End If
            ' Runs after either branch, and also for baud rates that match neither branch. The
            ' file is written again from the current state, and then dateiladen runs.
            dateischreiben()
            dateiladen()

        Catch ex As Exception
            MessageBox.Show("Error(1) : " & res.Read_ResX(language, 347) & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Startdatum ermitteln
    ''' </summary>
    ''' <param name="ende"></param>
    ''' <param name="intervall"></param>
    ''' <param name="anzahlds"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function startDatumermitteln(ByVal ende As DateTime, ByVal intervall As Integer, ByVal anzahlds As Integer) As DateTime

        ' Steps back from ende by valuecount intervals. valuecount falls back to anzahlds only
        ' while it is 0; for example, 24 values at intervall 60 move the result back 24 hours.
        Dim z As Integer = 0
        If CDbl(valuecount) = 0 Then
            valuecount = anzahlds
        End If
        ' Only 1, 6 and 60 (minutes) and 10 (seconds) are handled. Any other interval leaves the
        ' result unassigned, so the function returns the default DateTime.
        If intervall = 6 Then
            While CDbl(valuecount) <> z
                ende = DateAdd(DateInterval.Minute, -6, ende)
                z += 1
            End While
            startDatumermitteln = ende
        ElseIf intervall = 60 Then
            While CDbl(valuecount) <> z
                ende = DateAdd(DateInterval.Minute, -60, ende)
                z += 1
            End While
            startDatumermitteln = ende
        ElseIf intervall = 1 Then
            While CDbl(valuecount) <> z
                ende = DateAdd(DateInterval.Minute, -1, ende)
                z += 1
            End While
            startDatumermitteln = ende
        ElseIf intervall = 10 Then
            While CDbl(valuecount) <> z
                ende = DateAdd(DateInterval.Second, -10, ende)
                z += 1
            End While
            startDatumermitteln = ende
        End If

    End Function
#End Region
End Class
