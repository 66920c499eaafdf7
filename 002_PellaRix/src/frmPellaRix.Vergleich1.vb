' Reads a tab-separated measurement log into dtvergleich1, derives modelled module voltage,
' current and power from its Ptot and Tmes readings into dtVergleich1Berechnung, and restores
' settings from a single-line project file. Vergleich1prjladen fills the loss boxes and module and
' inverter fields, then calls vergleich1Dateilesen with Prjdatei set. With that flag the reader
' runs vergleich1Berechnung and then draws the first day's chart. vergleich1Berechnung therefore
' depends on the module, inverter and loss fields being set before the file is read. The reader
' also records day start rows in TagesArray and cbvergleich1 so that other code can pick a day.
Imports ChartFX.WinForms
Imports System.IO
Imports System.Drawing.Printing
Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    Public Sub vergleich1Dateilesen(ByVal Dateiname As String, Optional ByVal Prjdatei As Boolean = False)
        Dim im As Integer
        Dim Vergleich1Zeile As String
        Dim Vergleich1datensatz As DataRow
        Dim Vergleich1zeit As Date
        Dim te As Integer
        Dim zpos, zpos1 As Integer
        Dim tagt, monatt, jahrt As String
        tageszaehler = 0
        Tagesposition = 0
        ' Holds the row number where each detected day starts, followed by the last row number.
        ' With 1001 slots it can take at most 1000 day starts.
        TagesArray = New Integer(1000) {}
        dterstellen()

        Using ireader As StreamReader = New StreamReader(Dateiname)
            Dim trennzeichen As Integer
            Dim werte() As String

            Dim datum1, startzeit1, intervall1 As String

            Dim vergleich1String As String
            Dim wert As String
            vergleich1String = ireader.ReadLine & vbCr
            '1.projektname
            vergleich1String = ireader.ReadLine & vbCr

            If vergleich1String.Length >= 9 Then
                datum1 = vergleich1String.Substring(0, 9)
                vergleich1String = vergleich1String.Remove(0, 9)
                vergleich1String = datum1 & "." & vergleich1String
            End If

            vergleich1String = ireader.ReadLine
            '5.Datum
            For im = 1 To 5
                vergleich1String = ireader.ReadLine()
            Next
            vergleich1String = ireader.ReadLine()
            ' The slash position picks the date layout. If there is no slash, or it sits at index
            ' 0, the text after the tab is parsed instead.
            trennzeichen = vergleich1String.IndexOf("/")

            If trennzeichen > 0 Then
                ' Slash at 7 means a one-digit day at 6, a one-digit month at 8 and a four-digit
                ' year at 10. The parts are rejoined as d.m.yyyy, parsed with the current culture
                ' and stored back as text.
                If trennzeichen = 7 Then
                    Tag = vergleich1String.Substring(6, 1)
                    monatt = vergleich1String.Substring(8, 1)
                    jahrt = vergleich1String.Substring(10, 4)
                    vergleich1String = CDate(Tag & "." & monatt & "." & jahrt)
                ElseIf trennzeichen = 8 Then
                    ' Slash at 8 means a two-digit day at 6 and a two-digit month at 9.
                    Tag = vergleich1String.Substring(6, 2)
                    monatt = vergleich1String.Substring(9, 2)
                    Try
                        jahrt = vergleich1String.Substring(12, 4)
                    Catch ex As Exception
                        ' Substring throws when the line ends before index 16, so a two-digit year
                        ' is used instead.
                        jahrt = vergleich1String.Substring(12, 2)
                    End Try

                    vergleich1String = CDate(Tag & "." & monatt & "." & jahrt)

                End If
            Else
                zpos = vergleich1String.IndexOf(vbTab)
                vergleich1String = vergleich1String.Substring(zpos + 1)
                Dim tmp As Date = CDate(vergleich1String)
                ' Converting a midnight Date to text drops the time part, so only the date stays
                ' in the string.
                vergleich1String = tmp.Date
            End If
            '6.Uhrzeit

            startzeit1 = ireader.ReadLine()
            ' With a dot in the line, characters 5-6 and 8-9 are joined with a colon. For example
            ' "08" and "30" become "08:30". Otherwise the text after the tab is used.
            zpos1 = startzeit1.IndexOf(".")
            If zpos1 > 0 Then
                tagt = startzeit1.Substring(5, 2)
                monatt = startzeit1.Substring(8, 2)
                startzeit1 = tagt & ":" & monatt
            Else
                zpos = startzeit1.IndexOf(vbTab)
                startzeit1 = startzeit1.Substring(zpos + 1)

            End If

            vergleich1Starttag = vergleich1String
            ' startZeit is both the timestamp of the placeholder row and the base from which every
            ' sample time is stepped.
            startZeit = CDate(vergleich1String & "  " & startzeit1)

            ireader.ReadLine()
            ireader.ReadLine()
            ireader.ReadLine()
            '9 Analyst
            For im = 1 To 2
                ireader.ReadLine()
            Next
            '10 intervall
            intervall1 = ireader.ReadLine
            Dim zpos2 As Integer = intervall1.IndexOf(vbTab)
            ' If the line has no tab, zpos2 is -1 and the whole line is converted.
            intervall = CInt(intervall1.Substring(zpos2 + 1))
            '11 Kommentar1

            For im = 1 To 8
                ireader.ReadLine()
            Next

            'zeile mit Daten
            Vergleich1zeit = startZeit

            te = 1
            datum(0) = startZeit
            ' The placeholder row at startZeit has zero values and no Nummer. Data rows then get
            ' Nummer 1, 2, ..., which matches their row index.
            Vergleich1datensatz = dtvergleich1.NewRow
            Vergleich1datensatz.Item("Zeit") = Vergleich1zeit
            Vergleich1datensatz.Item("Ptot") = 0
            Vergleich1datensatz.Item("Tmes") = 0
            dtvergleich1.Rows.Add(Vergleich1datensatz)
            te = 0

            ' Peek returns -1 at end of file, which ends the loop.
            Do While ireader.Peek > 0
                'Erst berechnen dann in in dta eintragen
                'Zeit
                If intervall = 10 Then
                    ' An interval of 10 is counted in seconds; every other value is counted in
                    ' minutes. Day markers after the first are only detected for intervals 1, 6,
                    ' 10 and 60.
                    Vergleich1zeit = Vergleich1zeit.AddSeconds(intervall)

                Else
                    Vergleich1zeit = Vergleich1zeit.AddMinutes(intervall)
                End If

                te = te + 1

                Vergleich1Zeile = ireader.ReadLine

                wert = Vergleich1Zeile
                werte = wert.Split(Chr(9))

                Vergleich1datensatz = dtvergleich1.NewRow
                Vergleich1datensatz.Item("Nummer") = te
                Vergleich1datensatz.Item("Zeit") = Vergleich1zeit

                ' Only the placeholder row exists yet, so this is the first sample. Its date
                ' becomes the first day entry and TagesArray(0) = 1.
                If dtvergleich1.Rows.Count = 1 Then

                    cbvergleich1.Items.Add(Vergleich1zeit.Day & "." & Vergleich1zeit.Month & "." & Vergleich1zeit.Year)

                    TagesArray(tageszaehler) = te
                    tageszaehler = tageszaehler + 1
                End If
                'Zeit
                If intervall = 60 Then
                    ' Converting a Date to text omits the time at exactly midnight, so a length
                    ' under 11 also marks a new day. With hourly steps, any time in hour 00 is the
                    ' day's first sample.
                    If Format(Vergleich1datensatz.Item("Zeit"), "HH") = "00" Or Len(CStr(Vergleich1datensatz.Item("Zeit"))) < 11 Then
                        cbvergleich1.Items.Add(Vergleich1zeit.Day & "." & Vergleich1zeit.Month & "." & Vergleich1zeit.Year)
                        TagesArray(tageszaehler) = te
                        tageszaehler = tageszaehler + 1
                    End If
                End If
                'Zeit
                If intervall = 6 Then
                    ' Six-minute steps hit exactly one of 00:00 to 00:05 each night, whatever the
                    ' start minute. For example, a start at 08:03 gives 00:03.
                    If Format(Vergleich1datensatz.Item("Zeit"), "HH:mm") = "00:00" Or Format(Vergleich1datensatz.Item("Zeit"), "HH:mm") = "00:01" Or Format(Vergleich1datensatz.Item("Zeit"), "HH:mm") = "00:02" Or Format(Vergleich1datensatz.Item("Zeit"), "HH:mm") = "00:03" Or Format(Vergleich1datensatz.Item("Zeit"), "HH:mm") = "00:04" Or Format(Vergleich1datensatz.Item("Zeit"), "HH:mm") = "00:05" Or Len(CStr(Vergleich1datensatz.Item("Zeit"))) < 11 Then
                        cbvergleich1.Items.Add(Vergleich1zeit.Day & "." & Vergleich1zeit.Month & "." & Vergleich1zeit.Year)
                        TagesArray(tageszaehler) = te
                        tageszaehler = tageszaehler + 1
                    End If
                End If

                'Zeit
                If intervall = 1 Then
                    ' One-minute steps always pass 00:00 exactly.
                    If Format(Vergleich1datensatz.Item("Zeit"), "HH:mm") = "00:00" Or Len(CStr(Vergleich1datensatz.Item("Zeit"))) < 11 Then
                        cbvergleich1.Items.Add(Vergleich1zeit.Day & "." & Vergleich1zeit.Month & "." & Vergleich1zeit.Year)
                        TagesArray(tageszaehler) = te
                        tageszaehler = tageszaehler + 1
                    End If
                End If
                If intervall = 10 Then
                    ' Ten-second steps pass 00:00:00 only if the start time's seconds are a
                    ' multiple of 10.
                    If Format(Vergleich1datensatz.Item("Zeit"), "HH:mm:ss") = "00:00:00" Or Len(CStr(Vergleich1datensatz.Item("Zeit"))) < 11 Then
                        cbvergleich1.Items.Add(Vergleich1zeit.Day & "." & Vergleich1zeit.Month & "." & Vergleich1zeit.Year)
                        TagesArray(tageszaehler) = te
                        tageszaehler = tageszaehler + 1
                    End If
                End If

                'pmppt
                Vergleich1datensatz.Item("Ptot") = CDbl(werte(1))
                ' A reading of exactly 1 is stored as 0, so vergleich1Berechnung treats it as a
                ' zero row.
                If Vergleich1datensatz.Item("ptot") = 1 Then Vergleich1datensatz.Item("ptot") = 0
                'tmesppt
                Vergleich1datensatz.Item("Tmes") = CDbl(werte(2))

                dtvergleich1.Rows.Add(Vergleich1datensatz)
            Loop
            ' Closes the last day, so day k spans TagesArray(k) up to the next entry.
            TagesArray(tageszaehler) = te

            Vergleich1Dtaeigeladen = True
            If Prjdatei = True Then
                vergleich1Berechnung()
                ' Both branches pass the start day's 23:59:59 and 00:00:01. With Prjdatei the
                ' calculation table is filled before the chart is built.
                VergleichsDia1Erstellen(CDate(vergleich1String & " 23:59:59"), CDate(vergleich1String & " 00:00:01"), True, "", -1)
            Else
                VergleichsDia1Erstellen(CDate(vergleich1String & " 23:59:59"), CDate(vergleich1String & " 00:00:01"), False, "", -1)
            End If
        End Using

    End Sub

    ''' <summary>
    ''' The project line is split on ";". Field 0 is the data file, 1 to 5 are the loss values, 6 is
    ''' the module name and 7 the inverter name. Fields 8, 9 and 11 to 13 build strdyneta; 8 times 9
    ''' is the module count.
    ''' </summary>
    Public Sub Vergleich1prjladen(ByVal Dateiname As String)
        ' Only the first line of the project file is used.
        Dim dateistream As FileStream = New IO.FileStream(Dateiname, IO.FileMode.OpenOrCreate, IO.FileAccess.Read)
        Dim ireader As StreamReader = New StreamReader(dateistream)
        Dim parameter As String()
        'Projektdaten abfragen
        menAnz.Enabled = True
        strProjekt = ireader.ReadLine
        ireader.Close()
        parameter = strProjekt.Split(CType(";", Char))
        tboVerlust1.Text = ""
        tboVerlust2.Text = ""
        tboVerlust4.Text = ""
        tboVerlust5.Text = ""
        tboVerlust6.Text = ""
        strDateiname = ""
        frmwr.dateiKennlinieWR = ""
        strDateiname = parameter(0)
        ' The five loss values go to tboVerlust1, 2, 4, 5 and 6; there is no third box here.
        tboVerlust1.Value = CDec(CDbl(parameter(1)))
        tboVerlust2.Value = CDec(CDbl(parameter(2)))
        tboVerlust4.Value = CDec(CDbl(parameter(3)))
        tboVerlust5.Value = CDec(CDbl(parameter(4)))
        tboVerlust6.Value = CDec(CDbl(parameter(5)))
        ' The field order in strdyneta is 11, 12, 13, 9, 8, after a leading "B".
        strdyneta = "B;" & CInt(parameter(11)) & ";" & CInt(parameter(12)) & ";" & CInt(parameter(13)) & ";" & CInt(parameter(9)) & ";" & CInt(parameter(8))
        intmodulanzahl = CInt(parameter(8)) * CInt(parameter(9))
        intAufstellung = CInt(parameter(13))
        Dim tmp1 As String = parameter(6)
        Dim tmp2 As String = parameter(7)

        Dim db As New datenbank()
        db.NameSuchen(tmp1)
        Dim invdb As New inverterdb()
        invdb.invnamesuchen(tmp2)

        'Datei lesen
        berechnetOK = False
        ' Failures while reading or calculating the data file are shown with resource text 261.
        ' Conversion errors in the project fields above are not caught here.
        Try
            vergleich1Dateilesen(strDateiname, True)
        Catch ex As Exception
            MsgBox(res.Read_ResX(language, 261) & vbCr & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one calculation row per dtvergleich1 row. Nummer counts from 0, which lines up with
    ''' the reader's placeholder and sample numbering. The method uses global module, inverter and
    ''' loss fields that must be set first.
    ''' </summary>
    Public Sub vergleich1Berechnung()
        Dim dtrow As DataRow
        Dim nummer As Integer = 0
        Dim invpplan As Double
        Dim dblpmpp As Double
        Dim dtrowBerechnung As DataRow
        Dim zz As Integer

        ' With no rows, the method shows resource text 211, calls buttonKickOn and leaves without
        ' calculating.
        If dtvergleich1.Rows.Count < 1 Then
            MsgBox(res.Read_ResX(language, 211))
            buttonKickOn()
            Exit Sub
        End If
        dtrow = dtvergleich1.NewRow
        zz = dtvergleich1.Rows.Count + 1

        ' These maxima are reset here but not updated by this method.
        pmppZ = 0
        pmppVZ = 0
        pmppMax = 0
        pmppVMax = 0
        ptotMax = 0
        tmodMax = 0
        tmesMax = 0
        imppMax = 0
        maxumpp = 0
        'Zeilen durchgehen
        For Each dtrow In dtvergleich1.Rows
            dtrowBerechnung = dtVergleich1Berechnung.NewRow
            ' Zero rows keep Tmes but get zero power, voltage and current. They also skip the
            ' logarithms below, which are undefined at 0.
            If dtrow.Item("Ptot") = 0 Then
                dtrowBerechnung.Item("Nummer") = nummer
                dtrowBerechnung.Item("Zeit") = dtrow.Item("Zeit")
                dtrowBerechnung.Item("Ptot") = 0
                dtrowBerechnung.Item("Tmes") = dtrow.Item("Tmes")
                dtrowBerechnung.Item("Pmpp") = 0.0
                dtrowBerechnung.Item("U") = 0.0
                dtrowBerechnung.Item("I") = 0.0
            Else

                dtrowBerechnung.Item("Nummer") = nummer
                dtrowBerechnung.Item("Zeit") = dtrow.Item("Zeit")
                dtrowBerechnung.Item("Ptot") = dtrow.Item("Ptot")
                dtrowBerechnung.Item("Tmes") = dtrow.Item("Tmes")

                ' Relative efficiency in percent: Ptot times ln(intQualitaet times Ptot), divided
                ' by (intQualitaet_1 times Ptot squared plus intQualitaet_2 times Ptot plus
                ' intQualitaet_3), divided by intQualitaet_4, times 100. Later lines divide it by
                ' 100 to use it as a factor.
                dblpmpp = (((dtrow.Item("Ptot") * Math.Log(intQualitaet * dtrow.Item("Ptot"))) / (intQualitaet_1 * (dtrow.Item("Ptot") ^ 2) + dtrow.Item("Ptot") * intQualitaet_2 + intQualitaet_3) / intQualitaet_4) * 100)

                'modulleistung berechnen 
                If boolSolarmodulgewählt = False Then
                    'Vorschlagswerte
                    modulimppberechnet = 0
                    modulumppberechnet = 0
                    modulleistungberechnet = 0
                    ' Temperature coefficients are given in percent of Umpp and Impp. The defaults
                    ' aU and aI apply when no module was chosen.
                    alphaU = aU / 100 * dblmodulUmpp
                    alphaI = aI / 100 * dblmodulImpp
                    If boolerweitereModule = False Then
                        ' Voltage scales with log base 1000 of Ptot and current with Ptot/1000.
                        ' Both are corrected by alpha times (Tmes - 25). For example, at Ptot =
                        ' 1000 and Tmes = 25 the voltage is dblpmpp/100 times dblmodulUmpp.
                        modulumppberechnet = dblpmpp / 100 * (dblmodulUmpp * (Math.Log(dtrow.Item("Ptot")) / Math.Log(1000)) + alphaU * (dtrow.Item("Tmes") - 25))

                        modulimppberechnet = dblpmpp / 100 * (dblmodulImpp * (dtrow.Item("Ptot") / 1000) + alphaI * (dtrow.Item("Tmes") - 25))

                        modulleistungberechnet = modulumppberechnet * modulimppberechnet

                    Else
                        modulumppberechnet = dblpmpp / 100 * (dblmodulUmpp * (Math.Log(dtrow.Item("Ptot")) / Math.Log(1000)) + alphaU * (dtrow.Item("Tmes") - 25))
                        modulimppberechnet = dblpmpp / 100 * (dblmodulImpp * (dtrow.Item("Ptot") / 1000) + alphaI * (dtrow.Item("Tmes") - 25))
                        modulleistungberechnet = modulumppberechnet * modulimppberechnet
                        ' The WRVerl percentage reduces the power only when extended modules are
                        ' used; the default-module branch above has no such factor.
                        modulleistungberechnet = modulleistungberechnet * (WRVerl / 100)

                    End If

                Else
                    ' modulflaeche is the product of length and width divided by 1,000,000. It is
                    ' not used further in this method.
                    modulflaeche = dblmodullength * dblmodulwidth / 1000000
                    modulimppberechnet = 0
                    modulumppberechnet = 0
                    modulleistungberechnet = 0
                    alphaU = dblmodulTkU / 100 * dblmodulUmpp
                    alphaI = dblmodulTkI / 100 * dblmodulImpp
                    If boolerweitereModule = False Then
                        modulumppberechnet = dblpmpp / 100 * (dblmodulUmpp * (Math.Log(dtrow.Item("Ptot")) / Math.Log(1000)) + alphaU * (dtrow.Item("Tmes") - 25))
                        ' Only this branch multiplies the current by intmodulanzahl (field 8 times
                        ' field 9 of the project line).
                        modulimppberechnet = dblpmpp / 100 * (dblmodulImpp * (dtrow.Item("Ptot") / 1000) + alphaI * (dtrow.Item("Tmes") - 25)) * intmodulanzahl
                        modulleistungberechnet = modulumppberechnet * modulimppberechnet
                        modulleistungberechnet = modulleistungberechnet * (WRVerl / 100)
                    Else
                        modulumppberechnet = dblpmpp / 100 * (dblmodulUmpp * (Math.Log(dtrow.Item("Ptot")) / Math.Log(1000)) + alphaU * (dtrow.Item("Tmes") - 25))

                        modulimppberechnet = dblpmpp / 100 * (dblmodulImpp * (dtrow.Item("Ptot") / 1000) + alphaI * (dtrow.Item("Tmes") - 25))

                        modulleistungberechnet = modulumppberechnet * modulimppberechnet
                        modulleistungberechnet = modulleistungberechnet * (WRVerl / 100)
                    End If
                End If
                'Modulleistung und PL-Kurve des WR kombinieren    
                If boolInvertergewählt = True Then

                    If modulleistungberechnet = 0 Then
                        invpplan = 0
                    Else
                        Dim ppr As Double
                        ' ppr is the module power as a percentage of dblInvNomPower times 1000.
                        ' For example, 3000 against 5 gives 60, which selects dblInvEff50.
                        ppr = (modulleistungberechnet / (dblInvNomPower * 1000)) * 100
                        ' Cases are tested in order and the first match wins. Boundary values go
                        ' to the lower band: 7 uses Eff5, 13 uses Eff10, 25 uses Eff20, 35 uses
                        ' Eff30 and 75 uses Eff50.
                        Select Case ppr
                            Case Is <= 7
                                invpplan = modulleistungberechnet / 100 * dblInvEff5
                            Case 7 To 13
                                invpplan = modulleistungberechnet / 100 * dblInvEff10
                            Case 13 To 25
                                invpplan = modulleistungberechnet / 100 * dblInvEff20
                            Case 25 To 35
                                invpplan = modulleistungberechnet / 100 * dblInvEff30
                            Case 35 To 75
                                invpplan = modulleistungberechnet / 100 * dblInvEff50
                            Case Is > 75
                                invpplan = modulleistungberechnet / 100 * dblInvEff100
                        End Select
                    End If
                Else
                    ' Without an inverter the module power is passed through unchanged.
                    invpplan = modulleistungberechnet / 100 * 100
                End If
                ' dblInvPowerSumme is not reset in this method, so it keeps adding across calls.
                dblInvPowerSumme += invpplan

                ' Pmpp is stored as U times I. That excludes the WRVerl factor and the inverter
                ' efficiency, which only affect invpplan.
                dtrowBerechnung.Item("Pmpp") = modulumppberechnet * modulimppberechnet
                dtrowBerechnung.Item("U") = modulumppberechnet
            End If
            If dtrowBerechnung.Item("U") = 0 Then
                ' Rows with zero voltage, which includes every zero-Ptot row, get the text "0.00"
                ' as current.
                dtrowBerechnung.Item("I") = Format(0, "f2")
            Else
                dtrowBerechnung.Item("I") = modulimppberechnet
            End If
            dtVergleich1Berechnung.Rows.Add(dtrowBerechnung)
            nummer = nummer + 1
        Next

    End Sub
End Class
