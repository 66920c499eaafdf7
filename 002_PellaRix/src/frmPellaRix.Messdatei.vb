' Reads a tab-separated measurement file into the form's data table, gives every sample a
' timestamp and marks the rows where a new day begins. It then fills a summary grid and picks the
' first chart view. The file is read twice: once to count lines for the progress bar, then for
' fixed header lines and the samples, so each ReadLine depends on the exact line layout. Samples
' go to the shared table, day starts to tagesbedingung and datum, and extremes to maxtemp,
' maxptot, maxFtmes, mintmes and minfmes before erstelleDiagramm runs. On any exception the user
' sees the message and buttonKickOn is called.
Option Explicit On
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO.Ports
Imports System.IO
Imports System.DBNull
Imports ChartFX.WinForms
Imports System.Security

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

#Region "Variablen"

    'die Daten in das Datagrid einlesen

#End Region
#Region "Datei laden und anzeigen"

    ''' <summary>
    ''' Header order read below: software version, firmware, machine number after a tab, five
    ''' skipped lines, start date, start time, two skipped lines, end date, two skipped lines,
    ''' interval, eight skipped lines. After that each line is one sample, with power in tab field 1
    ''' and temperature in field 2. Adding or removing a header line shifts every later read.
    ''' </summary>
    Public Sub leseDatei(ByVal strDateiname As String)

        Try
            Me.BringToFront() ' sonst unsichtbar
            cbanzeigetag.Enabled = True
            cbanzeigegesamt.Enabled = True
            cbanzeigemonat.Enabled = True
            cbanzegewoche.Enabled = True

            pageViewMerker = 0
            pbdateiladen.Visible = True
            pbdateiladen.Value = 1

            Dim fileStreamEinlesen As New FileStream(strDateiname, FileMode.Open, FileAccess.Read)

            Dim zählen As Integer = 0
            If Not System.IO.File.Exists(strDateiname) Then 'möglicherweise ist Quelldatei gelöscht worden oder umbenannt, oder kopiert, oder ensthand noch ein anderes Prog ist lesend  (Array prüfen  size fehlerfreioe  Lesegeeschw. )
                MsgBox(res.Read_ResX(language, 200), MsgBoxStyle.Critical)

            End If
            ' The line count zählen only feeds the progress bar ratio inside the sample loop.
            Dim MySR As System.IO.StreamReader = New System.IO.StreamReader(strDateiname)
            Do While MySR.Peek > 0
                MySR.ReadLine() '(ReadLine)   'Liest nächste Linie
                zählen += 1 ' counter
            Loop

            MySR.Close()
            Dim theReader As System.IO.StreamReader = New StreamReader(CType(fileStreamEinlesen, Stream))
            Dim s As String
            Dim str As String = ""

            ' lese diverse (fixe) header Positionen ein
            str = theReader.ReadLine() & Chr(13)
            Dim softwareversion As String = str

            str = theReader.ReadLine() & Chr(13)
            ' A dot is inserted after the ninth character of the firmware line, e.g.
            ' "ABCDEFGHI123" becomes "ABCDEFGHI.123". The appended Chr(13) is removed later by
            ' Trim. A line shorter than nine characters throws here.
            Dim tag As String = str.Substring(0, 9)
            str = str.Remove(0, 9)
            str = tag & "." & str
            Dim fw As String
            fw = str 'firmware

            s = theReader.ReadLine()
            ' MacNo keeps everything after the first tab; with no tab IndexOf returns -1 and the
            ' whole line is kept.
            MacNo = s.Substring(s.IndexOf(vbTab) + 1)

            Dim g As Long

            For g = 1 To 5 Step 1

                theReader.ReadLine()
            Next
            Dim zeitDatum As String
            zeitDatum = theReader.ReadLine()
            Dim c As Integer
            ' The index of the first slash tells the date layout. At index 7, day and month are
            ' one digit each, e.g. "......5/3/2021" gives "5.3.2021". At index 8 both have two
            ' digits, e.g. "......05/03/2021" gives "05.03.2021". A slash at any other index
            ' leaves the line unchanged.
            c = zeitDatum.IndexOf("/")
            If c > 0 Then

                If c = 7 Then
                    Dim etag As String = zeitDatum.Substring(6, 1)

                    Dim emonat As String = zeitDatum.Substring(8, 1)

                    Dim ejahr As String = zeitDatum.Substring(10, 4)
                    zeitDatum = CDate(etag & "." & emonat & "." & ejahr)

                ElseIf c = 8 Then
                    Dim etag As String = zeitDatum.Substring(6, 2)

                    Dim emonat As String = zeitDatum.Substring(9, 2)
                    Dim ejahr As String

                    ' If the line ends after a two-digit year, the four-character Substring throws
                    ' and the two-digit form is read instead.
                    Try
                        ejahr = zeitDatum.Substring(12, 4)
                    Catch ex As Exception
                        ejahr = zeitDatum.Substring(12, 2)

                    End Try

                    zeitDatum = CDate(etag & "." & emonat & "." & ejahr)

                End If
            Else
                ' Without a slash, the text after the tab is parsed as a date and only its date
                ' part is kept. Assigning it to the String turns it back into text in the current
                ' culture.
                Dim dat8 As Date = CDate(zeitDatum.Substring(zeitDatum.IndexOf(vbTab) + 1))
                zeitDatum = dat8.Date

            End If
            str = theReader.ReadLine()
            ' A time containing a dot is read at fixed positions: hours at 5–6 and minutes at 8–9,
            ' so "Time 14.30" yields "14:30". Otherwise the text after the tab is used as is.
            c = str.IndexOf(".")
            If c > 0 Then
                Dim st As String = str.Substring(5, 2)

                Dim min As String = str.Substring(8, 2)
                str = st & ":" & min
            Else
                str = str.Substring(str.IndexOf(vbTab) + 1)
            End If


            ' startZeit is the timestamp of row 0 and of the first sample.
            startZeit = CDate(zeitDatum & "  " & str)
            theReader.ReadLine() ' Endzeit  mit Uhrzeit vorhanden

            theReader.ReadLine()
            strendedatum = theReader.ReadLine()
            ' The end date uses the same slash positions as the start date. Without a slash it is
            ' read at fixed positions, with a two-digit year at index 14–15.
            c = strendedatum.IndexOf("/")
            If c > 0 Then ' hier ist nur noch ein slash


                If c = 7 Then
                     etag = strendedatum.Substring(6, 1)

                     emonat = strendedatum.Substring(8, 1)

                     ejahr = strendedatum.Substring(10, 4)

                ElseIf c = 8 Then
                     etag = strendedatum.Substring(6, 2)

                     emonat = strendedatum.Substring(9, 2)
                     ejahr = strendedatum.Substring(12, 4)

                    Try
                        ejahr = strendedatum.Substring(12, 4)
                    Catch ex As Exception
                        ejahr = strendedatum.Substring(12, 2)

                    End Try

                End If
            Else
                 etag = strendedatum.Substring(6, 2)

                 emonat = strendedatum.Substring(9, 2)

                ejahr = strendedatum.Substring(14, 2)
            End If

            endedat = CDate(etag & "." & emonat & "." & ejahr)


            ' Resource 202 supplies the display format of the start timestamp, used in the caption
            ' and in the summary grid.
            zeitDatum = Format(startZeit, res.Read_ResX(language, 202))

            Dim startDatumZeit As String = zeitDatum
            dgResultAllTable.CaptionText = res.Read_ResX(language, 203) + " " + Format(startZeit, res.Read_ResX(language, 202))

            For g = 1 To 2 Step 1
                theReader.ReadLine()

            Next
            Dim temp As String
            temp = theReader.ReadLine()

            ' The interval picks the sampling mode: 10 means seconds between samples, while 1, 6
            ' and 60 mean minutes. Any other value still steps in minutes but gets no day
            ' detection, no interval text and no view selection below.
            intervall = CInt(temp.Substring(temp.IndexOf(vbTab) + 1))


            For g = 1 To 8 Step 1 'weitere Zeilen überlesen  Firmware,Display, Dev number  , modulreset, 10 Sekunden, Totalizer 1, Fan, 
                'alarm tresholds
                theReader.ReadLine()

            Next

            Dim t As System.DateTime
            t = startZeit

            Dim rowNummer As Integer

            Dim row As DataRow
            rowNummer = 1
            ' datum(0) holds the first day's start; each later day start goes into
            ' datum(dayCounter + 1).
            datum(0) = startZeit

            ' Row 0 is a zero-filled row at startZeit ahead of the samples, and it takes part in
            ' the Max and Min aggregates below.
            row = table.NewRow()
            row("Nummer") = 0
            row("Zeit") = t
            row("Ptot") = 0
            row("Tmes") = 0
            row("Ftmes") = 0
            row("Ftmod") = 0
            table.Rows.Add(row)

            ' t starts at startZeit, so the first sample shares row 0's time and each later sample
            ' is one interval later.
            Do While theReader.Peek > 0

                ' DoEvents lets the form repaint the progress bar and stay responsive while large
                ' files load.
                System.Windows.Forms.Application.DoEvents()
                Dim LineData As String = theReader.ReadLine()
                Dim daten() As String = LineData.Split(CChar(vbTab))

                row = table.NewRow()
                row("Nummer") = rowNummer
                row("Zeit") = t
                row("Ptot") = CDbl(daten(1))

                ' A power reading of exactly 1 is stored as 0.
                If row("ptot") = 1 Then
                    row("ptot") = 0
                End If
                row("Tmes") = CDbl(daten(2))

                Dim ftemp1 As Single
                ftemp1 = CSng(row("Tmes"))

                ' Fahrenheit is derived from the Celsius reading, e.g. 20 gives 20 * 9 / 5 + 32 =
                ' 68.
                row("Ftmes") = ftemp1 * 9 / 5 + 32.0
                pbdateiladen.Value = CInt(rowNummer / zählen) * 1000

                ' A sample starts a new day if its time is midnight for this interval, or if its
                ' CStr form is shorter than 11 characters. The second case happens because VB
                ' prints only the date when the time part is exactly midnight. The row number goes
                ' to tagesbedingung and the time to datum. rowNummer > 1 skips the first sample,
                ' and for hourly data any time in hour 00 counts.
                If intervall = 60 Then
                    If rowNummer > 1 And (Format(row("Zeit"), "HH") = "00" Or Len(CStr(row("Zeit"))) < 11) Then
                        tagesbedingung(dayCounter) = row("Nummer")
                        datum(dayCounter + 1) = t
                        dayCounter = dayCounter + 1
                    End If
                End If

                If intervall = 6 Then
                    ' Six-minute steps from any whole start minute put exactly one sample per day
                    ' into 00:00–00:05, so this window marks the day change.
                    If rowNummer > 1 And (Format(row("Zeit"), "HH:mm") = "00:00" Or Format(row("Zeit"), "HH:mm") = "00:01" Or Format(row("Zeit"), "HH:mm") = "00:02" Or Format(row("Zeit"), "HH:mm") = "00:03" Or Format(row("Zeit"), "HH:mm") = "00:04" Or Format(row("Zeit"), "HH:mm") = "00:05" Or Len(CStr(row("Zeit"))) < 11) Then

                        tagesbedingung(dayCounter) = row("Nummer")
                        datum(dayCounter + 1) = t
                        dayCounter = dayCounter + 1

                    End If
                End If
                If intervall = 1 Then
                    ' For one-minute data only 00:00 matches, once per day.
                    If rowNummer > 1 And (Format(row("Zeit"), "HH:mm") = "00:00" Or Len(CStr(row("Zeit"))) < 11) Then
                        tagesbedingung(dayCounter) = row("Nummer")
                        datum(dayCounter + 1) = t
                        dayCounter = dayCounter + 1
                    End If
                End If

                If intervall = 10 Then

                    ' For ten-second data only 00:00:00 exactly matches, besides the CStr length
                    ' test.
                    If rowNummer > 1 And (Format(row("Zeit"), "HH:mm:ss") = "00:00:00" Or Len(CStr(row("Zeit"))) < 11) Then
                        tagesbedingung(dayCounter) = row("Nummer")
                        datum(dayCounter + 1) = t
                        dayCounter = dayCounter + 1
                    End If
                End If
                ' Only interval 10 steps in seconds; every other interval steps in minutes.
                If intervall = 10 Then
                    t = t.AddSeconds(intervall)
                Else
                    t = t.AddMinutes(intervall)
                End If
                rowNummer += 1 'zeiler

                table.Rows.Add(row)

            Loop
            ' The extremes cover the whole table, including the zero row, and are set before
            ' erstelleDiagramm uses them.
            maxtemp = CDbl(table.Compute("Max(Tmes)", ""))
            maxptot = CDbl(table.Compute("Max(Ptot)", ""))
            maxFtmes = CSng(table.Compute("Max(Ftmes)", ""))
            mintmes = CDbl(table.Compute("Min(Tmes)", ""))
            minfmes = CDbl(table.Compute("Min(Ftmes)", ""))
            erstelleDiagramm()
            theReader.Close()

            ' The last sample lies intervall * (rowNummer - 2) after the start, because rowNummer
            ' ends one above the sample count and the first sample is at offset 0. For example,
            ' three hourly samples leave rowNummer at 4 and a last time of start + 120 minutes.
            If intervall = 10 Then
                dgResultAllTable.CaptionText = dgResultAllTable.CaptionText + "  " + res.Read_ResX(language, 209) + " " + Format(startZeit.AddSeconds(intervall * (rowNummer - 2)), res.Read_ResX(language, 208))
            Else
                dgResultAllTable.CaptionText = dgResultAllTable.CaptionText + "  " + res.Read_ResX(language, 209) + " " + Format(startZeit.AddMinutes(intervall * (rowNummer - 2)), res.Read_ResX(language, 208))
            End If
            lblNoDiagram.Text = res.Read_ResX(language, 287) + vbLf + res.Read_ResX(language, 288)

            ' Clearing first keeps a second load from appending below the previous file's summary
            ' rows.
            dtprojErgeb.Rows.Clear() ' löschen allte already vorhden rows 
            Dim dr, dr2, dr4, dr5, dr6, dr7, dr8, dr9, dr10 As DataRow
            dr = dtprojErgeb.NewRow
            dr2 = dtprojErgeb.NewRow
            dr4 = dtprojErgeb.NewRow
            dr5 = dtprojErgeb.NewRow
            dr6 = dtprojErgeb.NewRow
            dr7 = dtprojErgeb.NewRow
            dr8 = dtprojErgeb.NewRow
            dr9 = dtprojErgeb.NewRow
            dr10 = dtprojErgeb.NewRow
            dr("Bezeichnung") = res.Read_ResX(language, 88)
            dr("Value") = startDatumZeit
            dr2("Bezeichnung") = res.Read_ResX(language, 207)

            If intervall = 10 Then
                dr2("Value") = Format(startZeit.AddSeconds(intervall * (rowNummer - 2)), res.Read_ResX(language, 208))
            Else
                dr2("Value") = Format(startZeit.AddMinutes(intervall * (rowNummer - 2)), res.Read_ResX(language, 208))
            End If

            dr4("Bezeichnung") = res.Read_ResX(language, 352)
            ' rowNummer - 1 is the number of sample lines read, without row 0.
            dr4("Value") = rowNummer - 1


            dr5("Bezeichnung") = res.Read_ResX(language, 351)

            ' Only the four known intervals get a text; for any other the value stays unset.
            If intervall = 60 Then
                dr5("Value") = res.Read_ResX(language, 204)
            End If
            If intervall = 6 Then
                dr5("Value") = res.Read_ResX(language, 205)
            End If
            If intervall = 1 Then
                dr5("Value") = "1 minutliches Intervall"
            End If
            If intervall = 10 Then
                dr5("Value") = "10 Sekunden Intervall"
            End If

            dr6("Bezeichnung") = "MelteVo-Version"
            ' Trim removes the Chr(13) appended when the header line was read.
            softwareversion = softwareversion.Trim()


            dr6("Value") = softwareversion
            dr7("Bezeichnung") = res.Read_ResX(language, 196)

            dr7("Value") = MacNo

            dr8("Bezeichnung") = "Firmware"
            fw = fw.Trim()

            dr8("Value") = fw
            dr9("Bezeichnung") = res.Read_ResX(language, 408)
            Try
                ' A stored value of 0, or any exception here, shows resource text 499 instead of a
                ' percentage.
                If dblSpeicher = 0 Then
                    dr9("Value") = res.Read_ResX(language, 499)
                Else
                    dr9("Value") = CStr(dblSpeicher) & " %"
                End If
            Catch ex As Exception
                dr9("Value") = res.Read_ResX(language, 499)
            End Try

            dr10("Bezeichnung") = res.Read_ResX(language, 409)
            If boolrb = True Then
                dr10("Value") = "On"
            Else
                dr10("Value") = "Off"
            End If


            ' The order of these Add calls is the display order in both grids.
            dtprojErgeb.Rows.Add(dr)
            dtprojErgeb.Rows.Add(dr2)
            dtprojErgeb.Rows.Add(dr4)
            dtprojErgeb.Rows.Add(dr5)
            dtprojErgeb.Rows.Add(dr6)
            dtprojErgeb.Rows.Add(dr7)
            dtprojErgeb.Rows.Add(dr8)
            dtprojErgeb.Rows.Add(dr9)
            dtprojErgeb.Rows.Add(dr10)

            dgprojDaten.DataSource = dtprojErgeb

            dgvprojDaten2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            dgvprojDaten2.DataSource = dtprojErgeb

            ' The row count picks the first view, and the first matching branch clicks a menu item
            ' and leaves the method. For one-minute data, under 1440 rows (one day) shows only the
            ' day view. Under 10080 (one week), week and month are disabled. Under 41000, the
            ' total view is shown with month disabled. Otherwise the last test is always true and
            ' Blaetternall(100) runs.
            If intervall = 1 Then
                If rowNummer < 24 * 60 Then
                    menAnzgesZeit.Enabled = False
                    menAnzMonat.Enabled = False
                    menAnzWoche.Enabled = False
                    cbanzeigetag.Checked = True
                    cbanzeigegesamt.Enabled = False
                    cbanzeigemonat.Enabled = False
                    cbanzegewoche.Enabled = False
                    menAnzTag.PerformClick()
                    Exit Sub
                End If

                If rowNummer < (7 * 24 * 60) Then
                    cbanzeigetag.Checked = True
                    cbanzeigemonat.Enabled = False
                    cbanzegewoche.Enabled = False
                    menAnzMonat.Enabled = False
                    menAnzWoche.Enabled = False
                    cbanzeigegesamt.Checked = True
                    menAnzTag.PerformClick()
                    Exit Sub
                End If
                If rowNummer < 41000 Then

                    cbanzeigemonat.Enabled = False
                    menAnzMonat.Enabled = False
                    menAnzgesZeit.PerformClick()
                    Exit Sub
                End If
                If rowNummer > 20000 Then
                    cbanzeigetag.Enabled = True
                    cbanzeigegesamt.Enabled = True
                    cbanzeigemonat.Enabled = True
                    cbanzegewoche.Enabled = True
                    cbanzeigegesamt.Checked = True


                    Call Blaetternall(100)

                End If

            End If

            ' For ten-second data, 1440 rows span 4 hours and 7 * 24 * 6 * 60 = 60480 rows span
            ' one week. Below 268000 the total view is shown; anything larger reaches
            ' Blaetternall(100).
            If intervall = 10 Then

                If rowNummer < 24 * 60 Then
                    cbanzeigetag.Checked = True
                    cbanzeigegesamt.Enabled = False
                    cbanzeigemonat.Enabled = False
                    cbanzegewoche.Enabled = False
                    menAnzgesZeit.Enabled = False
                    menAnzMonat.Enabled = False
                    menAnzWoche.Enabled = False
                    menAnzTag.PerformClick()
                    Exit Sub

                End If
                If rowNummer < 7 * 24 * 6 * 60 Then
                    cbanzeigetag.Checked = True
                    cbanzeigemonat.Enabled = False
                    cbanzegewoche.Enabled = False
                    menAnzMonat.Enabled = False
                    menAnzWoche.Enabled = False

                    menAnzTag.PerformClick()
                    Exit Sub
                End If


                If rowNummer < 268000 Then

                    cbanzeigemonat.Enabled = False
                    menAnzMonat.Enabled = False
                    cbanzeigegesamt.Checked = True

                    menAnzgesZeit.PerformClick()
                    Exit Sub
                End If

                If rowNummer > 20000 Then

                    cbanzeigetag.Enabled = True
                    cbanzeigegesamt.Enabled = True
                    cbanzeigemonat.Enabled = True
                    cbanzegewoche.Enabled = True
                    cbanzeigegesamt.Checked = True

                    Call Blaetternall(100)
                End If
            End If

            ' Six-minute data has 10 samples per hour, so 500 rows are 50 hours and 7 * 24 * 10 =
            ' 1680 rows are one week. Exactly 7500 rows matches neither of the last two tests and
            ' leaves the controls as enabled at the start.
            If intervall = 6 Then
                If rowNummer < 500 Then
                    cbanzeigetag.Checked = True
                    cbanzeigegesamt.Enabled = False
                    cbanzeigemonat.Enabled = False
                    cbanzegewoche.Enabled = False
                    menAnzgesZeit.Enabled = False
                    menAnzMonat.Enabled = False
                    menAnzWoche.Enabled = False
                    menAnzTag.PerformClick()
                    Exit Sub
                End If
                If rowNummer < 7 * 24 * 10 Then
                    cbanzeigetag.Checked = True
                    cbanzeigemonat.Enabled = False
                    cbanzegewoche.Enabled = False
                    menAnzMonat.Enabled = False
                    menAnzWoche.Enabled = False
                    menAnzTag.PerformClick()
                    Exit Sub
                End If
                If rowNummer < 7500 Then

                    cbanzeigemonat.Enabled = False
                    menAnzMonat.Enabled = False
                    cbanzeigegesamt.Checked = True

                    menAnzgesZeit.PerformClick()
                    Exit Sub
                End If
                If rowNummer > 7500 Then
                    cbanzeigetag.Enabled = True
                    cbanzeigegesamt.Enabled = True
                    cbanzeigemonat.Enabled = True
                    cbanzegewoche.Enabled = True
                    cbanzeigegesamt.Checked = True
                    Call Blaetternall(10)
                End If
            End If

            ' For hourly data 168 rows are one week. As with six-minute data, exactly 750 rows
            ' matches no branch.
            If intervall = 60 Then

                If rowNummer < 50 Then
                    cbanzeigetag.Checked = True
                    cbanzeigegesamt.Enabled = False
                    cbanzeigemonat.Enabled = False
                    cbanzegewoche.Enabled = False
                    menAnzgesZeit.Enabled = False
                    menAnzMonat.Enabled = False
                    menAnzWoche.Enabled = False
                    menAnzTag.PerformClick()
                    Exit Sub
                End If
                If rowNummer < (7 * 24) Then
                    cbanzeigetag.Checked = True
                    cbanzeigemonat.Enabled = False
                    cbanzegewoche.Enabled = False
                    menAnzMonat.Enabled = False
                    menAnzWoche.Enabled = False
                    menAnzTag.PerformClick()
                    Exit Sub
                End If
                If rowNummer < 750 Then

                    cbanzeigemonat.Enabled = False
                    menAnzMonat.Enabled = False
                    cbanzeigegesamt.Checked = True

                    menAnzgesZeit.PerformClick()
                    Exit Sub
                End If
                If rowNummer > 750 Then
                    cbanzeigetag.Enabled = True
                    cbanzeigegesamt.Enabled = True
                    cbanzeigemonat.Enabled = True
                    cbanzegewoche.Enabled = True
                    cbanzeigegesamt.Checked = True


                    Call Blaetternall(10)

                End If

            End If

        Catch ex As Exception

            ' Any failure in parsing or display lands here. Resource text 210 and the full
            ' exception are shown, the form is brought forward and buttonKickOn runs. Rows already
            ' added to table stay in it.
            Dim str As String = res.Read_ResX(language, 210) + vbCr + ex.ToString()

            MessageBox.Show(str)


            Me.BringToFront()

            buttonKickOn()

        End Try

    End Sub
#End Region

End Class
