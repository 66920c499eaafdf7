' Draws the first comparison chart and loads a second comparison file into the form's data.
' VergleichsDia1Erstellen styles chartVergleich1, moves Tagesposition to the wanted day, filters
' dtvergleich1 or dtVergleich1Berechnung to that day's rows using the boundaries in TagesArray,
' and binds the view. The button handler needs at least two rows in data set 1, asks for a file,
' and passes it to Vergleich2prjladen or vergleich2Dateilesen depending on its name.
' vergleich2Dateilesen parses the file header for start date, start time and interval, then turns
' each tab-separated line into a timestamped row of dtvergleich2. While reading, it records the
' row number where each day begins in TagesArray2 and cbvergleich2 before handing off to
' VergleichsDia2Erstellen.
Imports SysaVo.ChartFX

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' starttag only feeds the title. chrtag "+" or "-" steps Tagesposition by one day, and
    ''' Tagesindex above -1 then overrides it. Prjdatei picks the source table and whether the
    ''' checkboxes decide which columns are plotted.
    ''' </summary>
    Sub VergleichsDia1Erstellen(ByVal starttag As DateTime, ByVal tagvor As DateTime, Optional ByVal Prjdatei As Boolean = False, Optional ByVal chrtag As String = "", Optional ByVal Tagesindex As Integer = -1)
        Dim e As Integer = 0
        Dim strlegend() As String
        Dim culture As System.Globalization.CultureInfo

        With chartVergleich1
            Dim ti As SysaVo.ChartFX.Title
            'Titel der Gallerie
            ti = .Titles(0)
            ti.Text = ""
            ti.Font = New Font("Arial", 14)
            ti.Alignment = System.Drawing.StringAlignment.Center
            If Prjdatei = False Then
                ' The date is turned into text with the current culture, not the chart's de-DE
                ' culture set below.
                ti.Text = Module1.res.Read_ResX(Module1.language, 234) & " " & CType(starttag.Date, String)
                .Series(0).Legend = Module1.res.Read_ResX(Module1.language, 55) ' = Leistung
                .Series(1).Legend = Module1.res.Read_ResX(Module1.language, 95) '  Tempertur
                .AxisY.Title.Text = Module1.res.Read_ResX(Module1.language, 55)
                .AxisY2.Title.Text = Module1.res.Read_ResX(Module1.language, 95)
            Else    'wenn Programm vom Starten des Programmes  geladen wird
                If cbVergleich1Ptot.Checked Then ti.Text = ti.Text & Module1.res.Read_ResX(Module1.language, 55) & " "
                If cbVergleich1tmes.Checked Then ti.Text = ti.Text & Module1.res.Read_ResX(Module1.language, 95) & " "
                If cbVergleich1Pmpp.Checked Then
                    ti.Text = ti.Text & "Leistung "
                    chartVergleich1.Series(0).Legend = "Leistung "
                End If
                If cbVergleich1I.Checked Then
                    ti.Text = ti.Text & "Strom  "
                    chartVergleich1.Series(0).Legend = "Strom "
                End If
                If cbVergleich1U.Checked Then
                    ti.Text = ti.Text & "Spannung  "
                    chartVergleich1.Series(0).Legend = "Spannung "
                End If
                ti.Text = ti.Text & " " & CType(starttag.Date, String)
            End If
            ' Sets de-DE formatting for the chart's own labels and numbers.
            culture = New System.Globalization.CultureInfo("de-DE")
            .Culture = culture
            'Art der gallerie festlegen
            .Gallery = Gallery.Curve


            'Eintragung der BeschriftungsPunkte auf  X-achse
            .AxisX.Gridlines = True
            .AxisX.LabelsFormat.Format = AxisFormat.Time

            'Schriftgröße beschriften auf X-achse festlegen
            .AxisX.Title.Font = New Font("Arial", 10, FontStyle.Regular)
            .AxisY.Interlaced = True

            .AxisY.MinorGridlines = False
            .AxisY.LabelsFormat.Decimals = 0
            'Bezeichnung  Y-Achsen
            Try
                ' Diatext1 must return at least two parts joined by ";". With "Ptot;Tmes", the
                ' primary axis and series 0 get "Ptot", and the secondary axis and series 1 get
                ' "Tmes". With fewer parts, strlegend(1) throws before anything is assigned, and
                ' the catch keeps the titles set above.
                Dim strlegendtext As String = Diatext1()
                strlegend = strlegendtext.Split(";")
                .AxisY2.Title.Text = strlegend(1)
                .AxisY.Title.Text = strlegend(0)

                .SerLeg(0) = strlegend(0)
                .SerLeg(1) = strlegend(1)
            Catch ex As Exception

            End Try

            .AxisY.TextColor = Color.Blue

            'Einstellung Achssen
            .AxisY.Title.Font = New Font("Arial", 10, FontStyle.Regular)
            .AxisY.Title.TextColor = Color.Blue
            .AxisY2.Title.Font = New Font("Arial", 10, FontStyle.Regular)
            .AxisY2.Title.TextColor = Color.Green
            .AxisY2.TextColor = Color.Green

            .AxisY2.Visible = True
            .AxisY2.TickMark = TickMark.Cross
            .AxisY2.MinorTickMark = TickMark.Cross
            .AxisY2.LabelsFormat.Decimals = 0
            .AxisY2.Gridlines = True
            .AxisY2.MinorGridlines = True
            .ToolBar = False
            .DataEditor = True
            .ToolBarObj.RemoveAt(5, 11)

            .SerLegBox = True
            .SerLegBoxObj.Docked = Docked.Bottom
            .DataSourceSettings.DataStyle = DataStyle.ByPoint
            'Zuordnung der Dataten
            .Series(0).YAxis = YAxis.Primary
            .Series(1).YAxis = YAxis.Secondary

            .Series(0).Color = Color.Blue
            .Series(1).Color = Color.Green
            'Festlegung welche Tage im Diagramm vorhanden sein sollen.
            If chrtag.Equals("+") Then
                Tagesposition = Tagesposition + 1
            Else
                If chrtag.Equals("-") Then
                    Tagesposition = Tagesposition - 1
                End If
            End If
            If Tagesindex > -1 Then
                Tagesposition = Tagesindex
            End If
            If Prjdatei = False Then
                Try
                    ' Both bounds are exclusive. With TagesArray {1, 145, 289} and Tagesposition
                    ' 1, the filter keeps Nummer 146 to 288. An index outside TagesArray throws
                    ' here, so the method shows the message and returns before binding, and
                    ' Tagesposition keeps its moved value.
                    dtvergleich1.DefaultView.RowFilter = "Nummer >" & TagesArray(Tagesposition) & " And Nummer <" & TagesArray(Tagesposition + 1)
                Catch ex As Exception
                    MessageBox.Show("No data for this day!", "No Data", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try

            Else
                Try
                    dtVergleich1Berechnung.DefaultView.RowFilter = "Nummer >" & TagesArray(Tagesposition) & " And Nummer <" & TagesArray(Tagesposition + 1)
                Catch ex As Exception
                    MessageBox.Show("No data for this day!", "No Data", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try

            End If
            ' Column indexes refer to the bound view: column 0 is ignored, column 1 gives the X
            ' labels, and columns 2 to 6 are value columns.
            .DataType(0) = DataType.NotUsed
            .DataType(1) = DataType.Label

            If Prjdatei = False Then
                ' A plain file plots only columns 2 and 3.
                .DataType(2) = DataType.Value
                .DataType(3) = DataType.Value
                .DataType(4) = DataType.NotUsed
                .DataType(5) = DataType.NotUsed
                .DataType(6) = DataType.NotUsed
                chartVergleich1.DataSource() = dtvergleich1.DefaultView()
            Else
                ' With no box checked, Ptot and tmes are checked so the chart always has at least
                ' one value column.
                If cbVergleich1I.Checked = False And cbVergleich1Pmpp.Checked = False And cbVergleich1Ptot.Checked = False And cbVergleich1tmes.Checked = False And cbVergleich1U.Checked = False Then
                    cbVergleich1Ptot.Checked = True
                    cbVergleich1tmes.Checked = True
                End If
                If cbVergleich1Ptot.Checked = True Then
                    .DataType(2) = DataType.Value
                Else
                    .DataType(2) = DataType.NotUsed
                End If
                If cbVergleich1tmes.Checked = True Then
                    .DataType(3) = DataType.Value
                Else
                    .DataType(3) = DataType.NotUsed
                End If
                If cbVergleich1Pmpp.Checked = True Then
                    .DataType(4) = DataType.Value
                Else
                    .DataType(4) = DataType.NotUsed
                End If
                If cbVergleich1I.Checked = True Then
                    .DataType(5) = DataType.Value
                Else
                    .DataType(5) = DataType.NotUsed
                End If
                If cbVergleich1U.Checked = True Then
                    .DataType(6) = DataType.Value
                Else
                    .DataType(6) = DataType.NotUsed
                End If
                chartVergleich1.DataSource() = dtVergleich1Berechnung.DefaultView()
            End If


        End With

    End Sub


    Private Sub btnvergleichDatei2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnvergleichDatei2.Click
        ' Data set 1 needs at least two rows before a second file is accepted.
        If Module1.dtvergleich1.Rows.Count < 2 Then
            MessageBox.Show(res.Read_ResX(language, 549))
            Exit Sub
        End If
        ' Clears the day list of data set 2 so the new file's days replace it.
        cbvergleich2.Items.Clear()
        cbvergleich2.Text = ""
        Dim fd As OpenFileDialog = OpenFileDialog1
        Dim strFileName As String
        'Set the Filter property.
        fd.InitialDirectory = Module1.speicherort
        fd.Filter = "SLD-Dateien (*.sld)|*.sld"
        fd.Title = "zweite Vergleichsdateien laden!"
        ' Cancelling shows a message and leaves data set 2 unchanged.
        If fd.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
            MsgBox(res.Read_ResX(language, 163))
            Exit Sub
        End If
        'starten des Auslesens der Daten
        strFileName = fd.FileName
        fd = Nothing
        ' The choice depends only on whether the file name contains ".prj". gpvergleich2 is
        ' enabled only for project files, and the module flag records the choice for other code.
        If strFileName.Contains(".prj") Then
            gpvergleich2.Enabled = True
            Module1.boolverglich2IstProjektDatei = True
            Vergleich2prjladen(strFileName)
        Else
            Module1.boolverglich2IstProjektDatei = False
            gpvergleich2.Enabled = False
            vergleich2Dateilesen(strFileName)
        End If


    End Sub
    ''' <summary>
    ''' Resets the day counter, the day position and both set-2 tables before reading. ReDim gives
    ''' TagesArray2 indexes 0 to 1000.
    ''' </summary>
    Sub vergleich2Dateilesen(ByVal Dateiname As String, Optional ByVal Prjdatei As Boolean = False)
        tageszaehler2 = 0
        Tagesposition2 = 0
        ' Die Datei ersetzt die zuletzt in den Datensatz 2 geladene, wie dterstellen es für Satz 1 tut.
        dtvergleich2.Rows.Clear()
        dtVergleich2Berechnung.Rows.Clear()
        ReDim TagesArray2(1000)
        '   reset necesary variables
        Dim row As DataRow
        Dim ZeitVariable As DateTime
        Dim Zeile As Integer
        Dim Lese_Monat As String
        Dim Lese_Jahr As String
        Dim zeileninhalt As String
        Dim Position As Integer

        'lesen der Datei
        Using objReader As New System.IO.StreamReader(Dateiname)
            ' The first line holds the date and is not used further.
            Dim Dateizeile As String = objReader.ReadLine() & vbCr 'Datum
            Dim T1 As String
            Dim Kopfzeile As String
            Dim Minuten As String
            Dim Stunden As String
            Dim splitarr As String()
            Dim Zeilennummer As Integer

            Dateizeile = objReader.ReadLine() & vbCr 'MatchID
            T1 = Dateizeile.Substring(0, 9) 'bezeichnung "MatchID"
            Dateizeile = Dateizeile.Remove(0, 9)
            Dateizeile = T1 & "." & Dateizeile
            'Bezeichnung 
            objReader.ReadLine()


            ' Skips five header lines.
            For Zeile = 1 To 5 'einlesen der Zeilen Registernummer --- Sonnensensor-Nr.
                objReader.ReadLine()
            Next

            ' Date line. Examples below count from index 0. A "/" at index 7 means a one-digit day
            ' at 6, month at 8 and year at 10 to 13, giving e.g. "5.3.2008". A "/" at index 8
            ' means two-digit day and month, and a four-digit year or two digits if the line is
            ' shorter. Without "/", the text after the first tab is parsed and its time dropped.
            zeileninhalt = objReader.ReadLine() ' 29.01.2008	13:30
            Position = zeileninhalt.IndexOf("/")
            If Position > 0 Then
                If Position = 7 Then
                    Tag = zeileninhalt.Substring(6, 1)
                    Lese_Monat = zeileninhalt.Substring(8, 1)
                    Lese_Jahr = zeileninhalt.Substring(10, 4)
                    ' Assigning the Date back to the String stores it in the current culture's
                    ' date format, which the CDate calls below parse again.
                    zeileninhalt = CDate(Tag & "." & Lese_Monat & "." & Lese_Jahr)
                ElseIf Position = 8 Then
                    Tag = zeileninhalt.Substring(6, 2)
                    Lese_Monat = zeileninhalt.Substring(9, 2)
                    Try
                        Lese_Jahr = zeileninhalt.Substring(12, 4)
                    Catch ex As Exception
                        Lese_Jahr = zeileninhalt.Substring(12, 2)
                    End Try

                    zeileninhalt = CDate(Tag & "." & Lese_Monat & "." & Lese_Jahr)
                End If
            Else
                Dim zeitvar As DateTime = CDate(zeileninhalt.Substring(zeileninhalt.IndexOf(vbTab) + 1))
                zeileninhalt = CDate(zeitvar.Date)
            End If

            'verarbeitung
            Kopfzeile = objReader.ReadLine() 'Zeit Startzustand
            ' A "." means the time sits at fixed offsets. "Zeit 13.30" gives hours "13" from index
            ' 5 and minutes "30" from index 8, so "13:30". Otherwise the text after the tab is
            ' used as is.
            Position = Kopfzeile.IndexOf(".")

            If Position > 0 Then
                Stunden = Kopfzeile.Substring(5, 2)
                Minuten = Kopfzeile.Substring(8, 2)
                Kopfzeile = Stunden & ":" & Minuten
            Else
                Kopfzeile = Kopfzeile.Substring(Kopfzeile.IndexOf(vbTab) + 1)
            End If
            vergleich2Starttag = CDate(zeileninhalt)
            ' startZeit combines the parsed date and time and is the timestamp of the first row.
            startZeit = CDate(zeileninhalt & "  " & Kopfzeile)

            ' Skips five more header lines before the interval line.
            objReader.ReadLine() 'Startreferenz
            objReader.ReadLine() '
            objReader.ReadLine() 'Endreferenz
            For Zeile = 1 To 2 'einlesen der Zeilen Anz meßpunkte
                objReader.ReadLine() 'Blank
            Next

            Dim Puffer As String
            Kopfzeile = objReader.ReadLine() 'Suchen der Intervallfestlegung
            ' The interval is the integer after the tab on this line.
            intervall = CInt(Kopfzeile.Substring(Kopfzeile.IndexOf(vbTab) + 1))

            ' Skips eight lines so the next read returns the first measurement.
            For Zeile = 1 To 8 'einlesen der Zeilen  Blank; Zeit / Ptot / Tmes.
                ' lesen bis  tatsächliche Messwerte beginnen
                objReader.ReadLine() 'Blank
            Next

            ' datelesen wird jetzt gestartet
            ZeitVariable = startZeit ' einlesen Starttag  
            Zeilennummer = 1
            datum(0) = startZeit
            ' Start row carrying startZeit and zero values. Nummer is left unset, so the Nummer
            ' filters of the day view never match it.
            row = dtvergleich2.NewRow() 'Starttag  wird eingetragen 
            row("Zeit") = ZeitVariable
            row("Ptot") = 0
            row("Tmes") = 0

            dtvergleich2.Rows.Add(row)
            ' Reset so the first data line gets Nummer 1.
            Zeilennummer = 0
            ' Peek returns -1 at end of file, which ends the loop.
            Do While objReader.Peek > 0
                ' An interval of 10 counts in seconds and every other value in minutes. Time
                ' advances before the line is read, so with start 13:30 and interval 6 the first
                ' data row is 13:36.
                If intervall = 10 Then
                    ZeitVariable = ZeitVariable.AddSeconds(intervall)
                Else
                    ZeitVariable = ZeitVariable.AddMinutes(intervall)
                End If

                Zeilennummer = Zeilennummer + 1
                Puffer = objReader.ReadLine()

                splitarr = Puffer.Split(vbTab) 'splitten der daten


                row = dtvergleich2.NewRow 'Reihe eintragen 
                row("Nummer") = Zeilennummer
                row("Zeit") = ZeitVariable
                ' Only the start row exists yet, so this is the first data line. Its day becomes
                ' the first list entry and TagesArray2(0) = 1.
                If dtvergleich2.Rows.Count = 1 Then
                    cbvergleich2.Items.Add(ZeitVariable.Day & "." & ZeitVariable.Month & "." & ZeitVariable.Year)
                    TagesArray2(tageszaehler2) = Zeilennummer
                    tageszaehler2 = tageszaehler2 + 1
                End If
                ' da das Anfangsdatum eingetragen erzeuge variable für nächsten Tag
                If intervall = 60 Then
                    ' With 60-minute steps, exactly one row per day has hour 00. CStr of a
                    ' DateTime at exactly midnight gives only the date, e.g. "29.01.2008" with 10
                    ' characters, so the length test also catches midnight.
                    If CBool(Format(row("Zeit"), "HH") = "00") Or Len(CStr(row("Zeit"))) < 11 Then
                        cbvergleich2.Items.Add(ZeitVariable.Day & "." & ZeitVariable.Month & "." & ZeitVariable.Year)
                        TagesArray2(tageszaehler2) = Zeilennummer
                        tageszaehler2 = tageszaehler2 + 1
                    End If
                End If
                If intervall = 6 Then
                    ' With 6-minute steps, exactly one row per day falls between 00:00 and 00:05.
                    If CBool(Format(row("Zeit"), "HH:mm") = "00:00") Or CBool(Format(row("Zeit"), "HH:mm") = "00:01") Or CBool(Format(row("Zeit"), "HH:mm") = "00:02") Or CBool(Format(row("Zeit"), "HH:mm") = "00:03") Or CBool(Format(row("Zeit"), "HH:mm") = "00:04") Or CBool(Format(row("Zeit"), "HH:mm") = "00:05") Or Len(CStr(row("Zeit"))) < 11 Then
                        cbvergleich2.Items.Add(ZeitVariable.Day & "." & ZeitVariable.Month & "." & ZeitVariable.Year)
                        TagesArray2(tageszaehler2) = Zeilennummer
                        tageszaehler2 = tageszaehler2 + 1
                    End If
                End If
                ' Intervals other than 60, 6, 1 and 10 register no day starts beyond the first.
                If intervall = 1 Then
                    If CBool(Format(row("Zeit"), "HH:mm") = "00:00") Or Len(CStr(row("Zeit"))) < 11 Then
                        cbvergleich2.Items.Add(ZeitVariable.Day & "." & ZeitVariable.Month & "." & ZeitVariable.Year)
                        TagesArray2(tageszaehler2) = Zeilennummer
                        tageszaehler2 = tageszaehler2 + 1
                    End If
                End If
                If intervall = 10 Then
                    If CBool(Format(row("Zeit"), "HH:mm:ss") = "00:00:00") Or Len(CStr(row("Zeit"))) < 11 Then
                        cbvergleich2.Items.Add(ZeitVariable.Day & "." & ZeitVariable.Month & "." & ZeitVariable.Year)
                        TagesArray2(tageszaehler2) = Zeilennummer
                        tageszaehler2 = tageszaehler2 + 1
                    End If
                End If

                ' einträgen der einzelnen Werte
                row("Ptot") = CDbl(splitarr(1))
                ' A Ptot of exactly 1 is stored as 0.
                If row("ptot") = 1 Then
                    row("ptot") = 0
                End If
                row("Tmes") = CDbl(splitarr(2))

                dtvergleich2.Rows.Add(row)

            Loop

            ' The last line number closes the final day, so its filter "Nummer < next" has an
            ' upper bound. Example: day starts at 1 and 145 with 300 lines give TagesArray2 {1,
            ' 145, 300}.
            TagesArray2(tageszaehler2) = Zeilennummer
        End Using

        ' Marks data set 2 as loaded for other code on the form.
        Vergleich2Dtaeigeladen = True

        ' Project files run vergleich2Berechnung first. Both branches draw the chart for the
        ' file's start date from 00:00:01 to 23:59:59 with no day step.
        If Prjdatei = True Then
            vergleich2Berechnung()
            VergleichsDia2Erstellen(CDate(zeileninhalt & " 23:59:59"), CDate(zeileninhalt & " 00:00:01"), True, "", -1)
        Else
            VergleichsDia2Erstellen(CDate(zeileninhalt & " 23:59:59"), CDate(zeileninhalt & " 00:00:01"), False, "", -1)
        End If
    End Sub

End Class 'End Form
