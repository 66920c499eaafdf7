Imports System
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Color
Imports System.DBNull
Imports System.Math
Imports System.DateTime
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.DataTable
Imports Chartfx.WinForms.Legend
Imports System.DirectoryServices
Imports ChartFX.WinForms
Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

#Region "Arbeitsprozeduren"

    ''' <summary>
    ''' Remaining efficiency after the six recorded losses. Example: losses 2, 3, 1, 0.5, 1.5 and 2
    ''' give 100 - 10 = 90. Nothing limits the result, so losses totalling more than 100 give a
    ''' negative value.
    ''' </summary>
    Public Sub Verluste()
        Dim variableverl1, variableverl2, variableverl3, variableverl4, variableverl5, variableverl6 As Double
        variableverl1 = intVerlust1
        variableverl2 = intVerlust2
        variableverl3 = intVerlust3
        variableverl4 = intVerlust4
        variableverl5 = intVerlust5
        variableverl6 = intVerlust6
        WRVerl = 100 - (variableverl1 + variableverl2 + variableverl3 + variableverl4 + variableverl5 + variableverl6)
        tboVerlustall.Text = CType(WRVerl, String)
    End Sub
    ''' <summary>
    ''' Shows one day. The filter is exclusive at both ends, so StartCount and EndCount are the rows
    ''' just outside the day.
    ''' </summary>
    Private Function Blaettern()
        If pageCounter >= dayCounter Then       ' Wenn Zähler am Ende der Datumsbedingung angekommen
            ' Reached only when dayCounter is 0 or less, so there is no boundary to index.
            If pageCounter = 0 Then
                StartCount = 0                                      ' Wenn Zähler = 0, Start auf erste Zeile stellen
            Else
                pageCounter = dayCounter                            ' ansonsten letztes Datum als Startwert nehmen
                ' One less than the last boundary, so the exclusive filter still shows the
                ' boundary row itself.
                StartCount = tagesbedingung(pageCounter - 1) - 1    ' Startwert = letzter Datumswert
            End If
            EndCount = smaltable.Rows.Count         ' Endwert auf die Letzte Zeile der Tagestabelle setzen
            smalAnalyse()                           ' Aktuelle Sonnenangaben checken
            smaltable.DefaultView.RowFilter = "Nummer > " & StartCount & "And Nummer < " & EndCount        ' Ausgabetabelle auf neue filtern
            datumseinstellung()
            DatenQuelle()
            pageCounter = dayCounter                  ' Zähler einen Takt zurühren
            buttonKickOn()                          ' Buttons reaktivieren
        ElseIf pageCounter <= 0 Then                  ' wenn Zähler am Anfang
            pageCounter = 0
            StartCount = 0                            ' Startwert speichern
            EndCount = tagesbedingung(pageCounter)      'Endwert gleich erster Wert auf Tagesbedingung
            smalAnalyse()                               'Sonnenwerte ermitteln
            smaltable.DefaultView.RowFilter = "Nummer > " & StartCount & "And Nummer < " & EndCount       ' fILTER DEr Ansicht
            datumseinstellung()
            DatenQuelle()
            buttonKickOn()                                 ' Buttons anschalten
        Else
            EndCount = tagesbedingung(pageCounter)      ' Alle anderen Tage
            ' Each offset is one more than the number of rows wanted, because both filter bounds
            ' are exclusive. EndCount - 25 leaves 24 rows, - 241 leaves 240, - 1441 leaves 1440
            ' and - 8641 leaves 8640. Any other intervall keeps the previous StartCount.
            If intervall = 60 Then
                StartCount = EndCount - 25              'Startwerte für Stunden Intervalle
            End If
            If intervall = 6 Then
                StartCount = EndCount - 241             'Startwerte 10Minuten Intevalle
            End If
            If intervall = 1 Then
                StartCount = EndCount - 1441            'Startwerte 1 min
            End If
            If intervall = 10 Then
                StartCount = EndCount - 8641            ' Startwerte 10sek
            End If
            smalAnalyse()           ' Sonnenwerte ermitteln
            smaltable.DefaultView.RowFilter = "Nummer > " & StartCount & "And Nummer < " & EndCount         'DataView fIltern
            datumseinstellung()
            DatenQuelle()
            ' Under Windows this only moves the hidden page in the z-order; Mono's TabControl takes the
            ' z-order as the order of its pages, so the values page became page 0 and stayed shown over
            ' every other tab (seen). Left out, as it has no visible effect under Windows.
            ' tabWerte.BringToFront()                     ' ins erste Register kicken
            buttonKickOn()                              ' Buttons wieder aktivieren
            Refresh()
        End If
    End Function
    ''' <summary>
    ''' Shows seven days, from day pageCounter to day pageCounter + 6.
    ''' </summary>
    Private Function Blaettern7()
        Dim variable As Long

        variable = pageCounter + 7
        If variable > dayCounter Then       ' Wenn Zähler am Ende der Datumsbedingung angekommen
            ' Clamps to the last seven days, from the first row of day pageCounter on; with only
            ' seven days (dayCounter 6) that is from the first row, as in Blaettern.
            pageCounter = dayCounter - 6                            ' ansonsten letztes Datum als Startwert nehmen
            If pageCounter = 0 Then
                StartCount = 0
            Else
                StartCount = tagesbedingung(pageCounter - 1) - 1    ' Startwert = letzter Datumswert
            End If
            EndCount = table.Rows.Count         ' Endwert auf die Letzte Zeile der Tagestabelle setzen
            smalAnalyse()                           ' Aktuelle Sonnenangaben checken
            smaltable.DefaultView.RowFilter = "Nummer > " & StartCount & "And Nummer < " & EndCount        ' Ausgabetabelle auf neue filtern
            datumseinstellung()
            DatenQuelle()
            buttonKickOn()                          ' Buttons reaktivieren
        ElseIf pageCounter <= 0 Then                  ' wenn Zähler am Anfang
            pageCounter = 0
            StartCount = 0                            ' Startwert speichern
            ' Index 6 is the end of the seventh day.
            EndCount = tagesbedingung(6)      'Endwert gleich erster Wert auf Tagesbedingung
            smalAnalyse()                               'Sonnenwerte ermitteln
            smaltable.DefaultView.RowFilter = "Nummer > " & StartCount & "And Nummer < " & EndCount       ' fILTER DEr Ansicht
            datumseinstellung()
            DatenQuelle()
            buttonKickOn()                                 ' Buttons anschalten

        Else
            EndCount = tagesbedingung(pageCounter + 6)      ' Alle anderen Tage
            ' Again one more than the rows wanted: 169 leaves 7 * 24 = 168 rows, 1681 leaves 7 * 240
            ' = 1680, 10081 leaves 7 * 1440 = 10080 and 60481 leaves 7 * 8640 = 60480.
            If intervall = 60 Then
                StartCount = EndCount - 169              'Startwerte für Stunden Intervalle
            End If
            If intervall = 6 Then
                StartCount = EndCount - 1681             'Startwerte 10Minuten Intevalle
            End If
            If intervall = 1 Then
                StartCount = EndCount - 10081            'Startwerte 1 min
            End If
            If intervall = 10 Then
                StartCount = EndCount - 60481            ' Startwerte 10sek
            End If

            smalAnalyse()           ' Sonnenwerte ermitteln
            smaltable.DefaultView.RowFilter = "Nummer > " & StartCount & "And Nummer < " & EndCount         'DataView fIltern
            datumseinstellung()
            DatenQuelle()
            buttonKickOn()                              ' Buttons wieder aktivieren
            ' Left out as in Blaettern (Mono reorders the pages by it).
            ' tabWerte.BringToFront()                     ' ins erste Register kicken
        End If
    End Function
    ''' <summary>
    ''' Monthly view. For each of 31 days it finds the row with the highest Ptot and copies only
    ''' that row into smaltable. table.Rows(nummer) relies on Nummer being equal to the row's
    ''' position in table, with the DefaultView of table in that same order.
    ''' </summary>
    Private Function Blaettern31()
        Dim maxleistung As Integer
        Dim nummer As Integer
        Dim startjahr, endjahr, ma As Integer
        smaltable.Clear()
        ' Keeps the view nearly empty while smaltable is rebuilt. The final filter "Nummer > 0"
        ' then shows the imported rows.
        smaltable.DefaultView.RowFilter = "Nummer=0"
        ' This If is separate from the If/Else below, so after clamping one of those branches also
        ' runs and rebuilds smaltable again.
        If pageCounter + 31 >= dayCounter Then
            pageCounter = dayCounter - 30
            startjahr = pageCounter
            endjahr = dayCounter
            StartCount = tagesbedingung(startjahr)
            EndCount = tagesbedingung(endjahr - 1)
            smalAnalyse()
            ' endjahr is inclusive, so mj reaches dayCounter and takes the last-day branch.
            For mj = startjahr To endjahr                               '    Schleife von erstem bis zum letzten Monat
                If mj = 0 Then
                    ' Day 0 starts at view row 1, so row 0 is never a candidate.
                    For ma = 1 To tagesbedingung(0) - 1 Step 1
                        If table.DefaultView(ma).Row("Ptot") > maxleistung Then
                            maxleistung = table.DefaultView(ma).Row("Ptot")
                            nummer = table.DefaultView(ma).Row("Nummer")
                        End If
                    Next
                End If
                If mj > 0 And mj <> dayCounter Then           'Schleife alle anderen Tage
                    For ma = tagesbedingung(mj - 1) To tagesbedingung(mj) - 1 Step 1
                        If table.DefaultView(ma).Row("Ptot") > maxleistung Then
                            maxleistung = table.DefaultView(ma).Row("Ptot")
                            nummer = table.DefaultView(ma).Row("Nummer")
                        End If
                    Next
                End If
                If mj = dayCounter Then               'Schleife letzter tag
                    ' The last day has no closing boundary and runs up to the second-to-last row.
                    For ma = tagesbedingung(mj - 1) To table.Rows.Count - 2 Step 1
                        If table.DefaultView(ma).Row("Ptot") > maxleistung Then
                            maxleistung = table.DefaultView(ma).Row("Ptot")
                            nummer = table.DefaultView(ma).Row("Nummer")
                        End If
                    Next
                End If
                ' If no row in the day had Ptot above 0, nummer is still 0 and row 0 is imported.
                ' The "Nummer > 0" filter then hides it.
                smaltable.ImportRow(table.Rows(nummer))

                ' Reset for each day, otherwise a peak from an earlier day would block every later
                ' day.
                maxleistung = 0                 ' Maximalleistung Löschen
                nummer = 0                      ' Nummer Löschen
            Next
            smaltable.DefaultView.RowFilter = "Nummer > 0"
            datumseinstellung()
            DatenQuelle1()
            buttonKickOn()
        End If
        If pageCounter <= 0 Then
            startjahr = 0
            ' Days 0 to 30 inclusive make 31 days.
            endjahr = 30
            For mj = startjahr To endjahr                               '    Schleife von erstem bis zum letzten Monat
                If mj = 0 Then
                    For ma = 1 To tagesbedingung(0) - 1 Step 1
                        If table.DefaultView(ma).Row("Ptot") > maxleistung Then
                            maxleistung = table.DefaultView(ma).Row("Ptot")
                            nummer = table.DefaultView(ma).Row("Nummer")
                        End If
                    Next
                End If
                If mj > 0 And mj <> dayCounter Then           'Schleife alle anderen Tage
                    For ma = tagesbedingung(mj - 1) To tagesbedingung(mj) - 1 Step 1
                        If table.DefaultView(ma).Row("Ptot") > maxleistung Then
                            maxleistung = table.DefaultView(ma).Row("Ptot")
                            nummer = table.DefaultView(ma).Row("Nummer")
                        End If
                    Next
                End If
                If mj = dayCounter Then               'Schleife letzter tag
                    For ma = tagesbedingung(mj - 1) To table.Rows.Count - 2 Step 1
                        If table.DefaultView(ma).Row("Ptot") > maxleistung Then
                            maxleistung = table.DefaultView(ma).Row("Ptot")
                            nummer = table.DefaultView(ma).Row("Nummer")
                        End If
                    Next
                End If

                smaltable.ImportRow(table.Rows(nummer))

                maxleistung = 0                 ' Maximalleistung Löschen
                nummer = 0                      ' Nummer Löschen
            Next
            smaltable.DefaultView.RowFilter = "Nummer > 0"
            pageCounter = 0
            datumseinstellung()
            DatenQuelle1()
            StartCount = 0
            EndCount = tagesbedingung(endjahr)
            smalAnalyse()

            buttonKickOn()
            ' Left out as in Blaettern (Mono reorders the pages by it).
            ' tabWerte.BringToFront()

        Else
            ' startjahr ends up equal to pageCounter, and the inclusive loop covers 31 days.
            endjahr = pageCounter + 30                      ' Zeiger um 30 erhöhen
            startjahr = endjahr - 30                    ' um 30 
            StartCount = tagesbedingung(startjahr - 1) - 1      ' Startwert holen (Ende des Vortags)
            EndCount = tagesbedingung(endjahr)          ' Endwert holen
            If endjahr = dayCounter Then EndCount = table.Rows.Count ' der letzte Tag reicht bis zur letzten Zeile
            smalAnalyse()                               ' Sonnenanalyse bringen
            smaltable.DefaultView.RowFilter = "Nummer=0"
            smaltable.Clear()                           ' reinigen
            For mj = startjahr To endjahr               '    Schleife von erstem bis zum letzten Monat
                If mj = 0 Then
                    For ma = 1 To tagesbedingung(0) - 1 Step 1
                        ' With >= the latest row holding the peak value wins, while the branches
                        ' above use > and keep the earliest.
                        If table.DefaultView(ma).Row("Ptot") >= maxleistung Then
                            maxleistung = table.DefaultView(ma).Row("Ptot")
                            nummer = table.DefaultView(ma).Row("Nummer")
                        End If
                    Next
                End If
                If mj > 0 And mj <> dayCounter Then           'Schleife alle anderen Tage
                    For ma = tagesbedingung(mj - 1) To tagesbedingung(mj) - 1 Step 1
                        If table.DefaultView(ma).Row("Ptot") >= maxleistung Then
                            maxleistung = table.DefaultView(ma).Row("Ptot")
                            nummer = table.DefaultView(ma).Row("Nummer")
                        End If
                    Next
                End If
                If mj = dayCounter Then               'Schleife letzter tag
                    For ma = tagesbedingung(mj - 1) To table.Rows.Count - 2 Step 1
                        If table.DefaultView(ma).Row("Ptot") >= maxleistung Then
                            maxleistung = table.DefaultView(ma).Row("Ptot")
                            nummer = table.DefaultView(ma).Row("Nummer")
                        End If
                    Next
                End If
                smaltable.ImportRow(table.Rows(nummer))

                maxleistung = 0                 ' Maximalleistung Löschen
                nummer = 0                      ' Nummer Löschen
            Next
            smaltable.DefaultView.RowFilter = "Nummer > 0"
            datumseinstellung()
            DatenQuelle1()
        End If

    End Function
    ''' <summary>
    ''' Overview of the whole table, thinned by zahl. 0 copies every row, while 2, 5, 10 and 100
    ''' copy only rows whose Nummer is a multiple of zahl. Any other value copies nothing.
    ''' </summary>
    Private Function Blaetternall(ByVal zahl As Integer)
        Dim zeile As Integer = 0
        Dim Zähler As Integer = 0
        ' With an empty table zeile is 0, but the loops then never run, so the divisions by zeile
        ' are not reached.
        zeile = table.Rows.Count
        smaltable.DefaultView.RowFilter = "Nummer=0"
        smaltable.Clear()
        pbdateiladen.Value = 0
        If zahl = 0 Then
            Dim r1 As DataRow = table.NewRow()
            Dim Z1 As Integer = 0

            For Each r1 In table.Rows                      ' Für jeden in der Tabelle
                smaltable.ImportRow(table.Rows(r1("Nummer"))) ' Zeile in kleinleistungs Tabelle kopieren
                Zähler += 1 ' erhöhe zähler
                ' Progress is the fraction Zähler / zeile scaled three ways: the label in percent,
                ' Wertefortschritt from 0 to 10 and pbdateiladen from 0 to 1000. Example: 250 of
                ' 1000 rows gives "25.00 %", 2.5 and 250. The formatted strings are converted back
                ' to Integer for Value, so fractions are rounded.
                lblStatus_Anzeige.Text = Format((Zähler / zeile) * 100, "F2") & " % der Datensätze gelesen!"
                lblStatus_Anzeige.Refresh()
                Wertefortschritt.Visible = True
                Wertefortschritt.Value = Format(((Zähler / zeile) * 10), "F2")
                pbdateiladen.Value = Format(((Zähler / zeile) * 1000), "F2")

            Next
        End If
        If zahl = 2 Then                                    ' Wenn 2 werte auslassen
            Dim r2 As DataRow = table.NewRow()
            Dim Z2 As Integer = 0
            For Each r2 In table.Rows
                pbdateiladen.Value = Format(((Zähler / zeile) * 1000), "F2")
                If r2("nummer") Mod 2 = 0 Then ' alle zwei Zeilen
                    ' In this branch Zähler counts only copied rows, so the percentages reach
                    ' about half when Nummer runs without gaps. The 5, 10 and 100 branches count
                    ' every row.
                    Zähler += 1 ' erhöhe zähler
                    lblStatus_Anzeige.Text = Format((Zähler / zeile) * 100, "F2") & " % der Datensätze gelesen!"
                    lblStatus_Anzeige.Refresh()
                    Wertefortschritt.Visible = True  ' Werte fortschritt anzeigen
                    Wertefortschritt.Value = Format(((Zähler / zeile) * 10), "F2")  ' Wertefortschritt bis 100 (99) festsetzen
                    smaltable.ImportRow(table.Rows(r2("Nummer")))        ' Zeile in kleinleistungs Tabelle kopieren
                    werterhöhen(1)
                End If
            Next
        End If

        If zahl = 5 Then                                    ' Wenn nur jeden 5. Wert kopieren
            Dim r5 As DataRow = table.NewRow()
            Dim Z5 As Integer = 0
            For Each r5 In table.Rows
                Zähler += 1 ' erhöhe zähler
                pbdateiladen.Value = Format(((Zähler / zeile) * 1000), "F2")
                If r5("nummer") Mod 5 = 0 Then ' alle 5 zeilen
                    lblStatus_Anzeige.Text = Format((Zähler / zeile) * 100, "F2") & " % der Datensätze gelesen!"
                    lblStatus_Anzeige.Refresh()
                    Wertefortschritt.Visible = True  ' Werte fortschritt anzeigen
                    Wertefortschritt.Value = Format(((Zähler / zeile) * 10), "F2")  ' Wertefortschritt bis 100 (99) festsetzen
                    smaltable.ImportRow(table.Rows(r5("Nummer")))    ' Zeile in kleinleistungs Tabelle kopieren
                    werterhöhen(1)
                End If
            Next
        End If
        If zahl = 10 Then                                    ' Wenn nur jeden 10. Wert kopieren
            Dim r0 As DataRow = table.NewRow()
            Dim Z3 As Integer = 0
            For Each r0 In table.Rows
                Zähler += 1 ' erhöhe zähler
                pbdateiladen.Value = Format(((Zähler / zeile) * 1000), "F2")
                If r0("nummer") Mod 10 = 0 Then
                    lblStatus_Anzeige.Text = Format((Zähler / zeile) * 100, "F2") & " % der Datensätze gelesen!"
                    lblStatus_Anzeige.Refresh()
                    Wertefortschritt.Visible = True  ' Werte fortschritt anzeigen
                    Wertefortschritt.Value = Format(((Zähler / zeile) * 10), "F2")  ' Wertefortschritt bis 100 (99) festsetzen
                    smaltable.ImportRow(table.Rows(r0("Nummer"))) ' Zeile in kleinleistungs Tabelle kopieren
                    werterhöhen(1)
                End If
            Next
        End If

        If zahl = 100 Then                                   ' wenn nur jeden 100. Wert kopieren
            Dim rh As DataRow = table.NewRow()
            Dim Z4 As Integer = 0
            For Each rh In table.Rows
                Zähler += 1 ' erhöhe zähler
                pbdateiladen.Value = Format(((Zähler / zeile) * 1000), "F2")
                If rh("nummer") Mod 100 = 0 Then
                    lblStatus_Anzeige.Text = Format((Zähler / zeile) * 100, "F2") & " % der Datensätze gelesen!"
                    lblStatus_Anzeige.Refresh()
                    Wertefortschritt.Visible = True  ' Werte fortschritt anzeigen
                    Wertefortschritt.Value = Format(((Zähler / zeile) * 10), "F2")  ' Wertefortschritt bis 100 (99) festsetzen
                    smaltable.ImportRow(table.Rows(rh("Nummer"))) ' Zeile in kleinleistungs Tabelle kopieren
                    werterhöhen(1)
                End If
            Next
        End If

        ' Hides row 0 and any placeholder rows with Nummer 0.
        smaltable.DefaultView.RowFilter = "Nummer > 0"
        ' The range for the overview is the whole table (both bounds exclusive, as on every page).
        StartCount = 0
        EndCount = table.Rows.Count
        pageCounter = 0
        smalAnalyse()
        Wertefortschritt.Visible = False

        datumseinstellung()
        DatenQuelle1()
        buttonKickOn()
        ' Left out as in Blaettern (Mono reorders the pages by it).
        ' tabWerte.BringToFront()
    End Function

    ''' <summary>
    ''' Sonnenwerte ermitteln: fasst die Zeilen der Seite, die der Filter danach zeigt (Nummer
    ''' zwischen StartCount und EndCount, beide ausgeschlossen), in resultPartTable zusammen, mit
    ''' den Zeilen und Regeln, nach denen berechnenTabelle resultAllTable füllt: Summen mal Dauer
    ''' eines Intervalls in Stunden, Leistung und Strom gemittelt über die Zeilen mit Einstrahlung,
    ''' Temperaturen über alle Zeilen. Vor der Berechnung gibt es nur Einstrahlung und Tmes.
    ''' </summary>
    Sub smalAnalyse()
        resultPartTable.Rows.Clear()

        Dim teiler As Double
        If intervall = 6 Then
            teiler = 10
        ElseIf intervall = 60 Then
            teiler = 1
        ElseIf intervall = 1 Then
            teiler = 60
        ElseIf intervall = 10 Then
            teiler = 360
        Else
            Exit Sub
        End If

        Dim anzahl, hell As Integer
        Dim berechnet As Boolean = False
        Dim ptotS, pmppS, imppS, tmesS, tmodS, pmppvS As Double
        Dim ptotM, pmppM, imppM, tmodM, pmppvM As Double
        Dim tmesM As Double = Double.MinValue
        Dim nummer As Long

        ' table ist nach Nummer geordnet (Zeile 0 ist die Nullzeile), so wie Blaetternall es nutzt.
        For nummer = Math.Max(StartCount + 1, 1) To Math.Min(EndCount - 1, table.Rows.Count - 1)
            Dim zeile As DataRow = table.Rows(nummer)
            anzahl += 1
            If zeile("Ptot") <> 0 Then hell += 1
            ptotS += zeile("Ptot")
            tmesS += zeile("Tmes")
            If zeile("Ptot") > ptotM Then ptotM = zeile("Ptot")
            If zeile("Tmes") > tmesM Then tmesM = zeile("Tmes")
            If Not IsDBNull(zeile("Pmpp")) Then
                berechnet = True
                pmppS += zeile("Pmpp")
                imppS += zeile("Impp")
                tmodS += zeile("Tmod")
                pmppvS += zeile("Pmppv")
                If zeile("Pmpp") > pmppM Then pmppM = zeile("Pmpp")
                If zeile("Impp") > imppM Then imppM = zeile("Impp")
                If zeile("Tmod") > tmodM Then tmodM = zeile("Tmod")
                If zeile("Pmppv") > pmppvM Then pmppvM = zeile("Pmppv")
            End If
        Next
        If anzahl = 0 Then
            Exit Sub
        End If
        ' Eine Seite ganz ohne Einstrahlung (Nacht) hat den Mittelwert 0.
        Dim hellTeiler As Integer = Math.Max(hell, 1)

        Teilergebnis(res.Read_ResX(language, 264), Format(ptotS / teiler, "n"), " Wh/m²", Format(ptotS / hellTeiler, "n"), " W/m²", Format(ptotM, "n"), " W/m²")
        If berechnet Then
            Teilergebnis(res.Read_ResX(language, 278), Format(pmppS / teiler, "n"), " Wh", Format(pmppS / hellTeiler, "n"), " W", Format(pmppM, "n"), " W")
            Teilergebnis(res.Read_ResX(language, 268), Format(imppS / teiler, "n"), " Ah", Format(imppS / hellTeiler, "n"), " A", Format(imppM, "n"), " A")
        End If
        Teilergebnis(res.Read_ResX(language, 266), "-", "-", Format(tmesS / anzahl, "n"), " °C", Format(tmesM, "n"), " °C")
        If berechnet Then
            Teilergebnis(res.Read_ResX(language, 269), "-", "-", Format(tmodS / anzahl, "n"), " °C", Format(tmodM, "n"), " °C")
            Teilergebnis(res.Read_ResX(language, 279), Format(pmppvS / teiler, "n"), " Wh", Format(pmppvS / hellTeiler, "n"), " W", Format(pmppvM, "n"), " W")
            Teilergebnis(res.Read_ResX(language, 280), Format((pmppS - pmppvS) / teiler, "n"), " Wh", Format((pmppS - pmppvS) / hellTeiler, "n"), " W", Format(pmppM - pmppvM, "n"), " W")
        End If
    End Sub

    Private Sub Teilergebnis(ByVal bezeichnung As String, ByVal gesamt As String, ByVal einheit1 As String, ByVal durchschnitt As String, ByVal einheit2 As String, ByVal maximum As String, ByVal einheit3 As String)
        Dim zeile As DataRow = resultPartTable.NewRow
        zeile("Bezeichnung") = bezeichnung
        zeile("Gesamt") = gesamt
        zeile("Einheit1") = einheit1
        zeile("Durchschnitt") = durchschnitt
        zeile("Einheit2") = einheit2
        zeile("Maximum") = maximum
        zeile("Einheit3") = einheit3
        resultPartTable.Rows.Add(zeile)
    End Sub
#End Region

    ''' <summary>
    ''' Advances pbdateiladen by erhohen and wraps it to 1 once it reaches 995, so repeated calls
    ''' keep it below 995 + erhohen.
    ''' </summary>
    Sub werterhöhen(ByVal erhohen As Integer)
        If pbdateiladen.Value < 995 Then
            pbdateiladen.Value += erhohen
        Else
            pbdateiladen.Value = 1
        End If
    End Sub
End Class
