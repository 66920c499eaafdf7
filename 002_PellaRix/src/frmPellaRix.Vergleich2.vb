' Loads a second comparison project, turns its rows of Ptot and Tmes values into module voltage,
' current and power, and draws one day of either the raw or the computed rows into
' chartVergleich2; the region at the end pages forward through days. Vergleich2prjladen parses one
' project line into form fields and globals, then passes the data file name to
' vergleich2Dateilesen. vergleich2Berechnung needs rows in dtvergleich2 and appends to
' dtVergleich2Berechnung, using the module count, loss and inverter settings the loader set.
' VergleichsDia2Erstellen filters one of those two tables by the Nummer range between entries of
' TagesArray2 at Tagesposition2 and binds it to the chart, with diaText2 giving axis titles and
' legends.
Imports System.IO
Imports SysaVo.ChartFX

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Only the second line of the file is parsed. Fields are separated by ";" and counted from 0,
    ''' so text before the first separator is dropped; field 1 is the data file name, 3 the inverter
    ''' curve file, 6, 7, 9, 10 and 11 the five loss values, 12 the inverter name, 13 the database
    ''' name, 14 the module count, 16 the mounting choice and 17 whether the inverter is used.
    ''' Fields 2, 4, 5, 8 and 15 are read past.
    ''' </summary>
    Public Sub Vergleich2prjladen(ByVal Dateiname As String)
        Dim aas As Short
        Dim strInvName, strDBNam As String
        Dim strVerlust1, strVerlust2, strVerlust4, strVerlust5, strVerlust6 As String

        Dim FS01 As New FileStream(Dateiname, FileMode.OpenOrCreate, FileAccess.Read)
        Dim SR01 As New StreamReader(FS01)

        menAnz.Enabled = True
        strProjekt = SR01.ReadLine
        ' Die erste Zeile hat den Aufbau von Vergleich1prjladen; dieser Aufbau steht in der zweiten.
        strProjekt = SR01.ReadLine
        SR01.Close()

        ' Each field below is built one character at a time by appending. The losses are built in
        ' strings of their own and their values set after the loop, as Vergleich1prjladen does:
        ' Mono shows an emptied box as "0,00", so appending to its Text gave 0,002 for 2.
        tboVerlust1.Text = ""
        tboVerlust2.Text = ""
        tboVerlust4.Text = ""
        tboVerlust5.Text = ""
        tboVerlust6.Text = ""

        strDateiname = ""
        frmwr.dateiKennlinieWR = ""

        ' On a separator the field counter goes up and a05 steps past it, so the character after
        ' the separator is handled in the same pass under the new field number. For "x;ab" the x
        ' falls in field 0 and is dropped, then a and b go to strDateiname. A "!" anywhere is
        ' skipped and never stored.
        For a05 As Short = 1 To Len(strProjekt)
            If Mid(strProjekt, a05, 1) = ";" Then
                aas += 1
                a05 += 1
            End If
            If Mid(strProjekt, a05, 1) = "!" Then
                Continue For
            End If

            Select Case aas

                Case 1
                    strDateiname = strDateiname & Mid(strProjekt, a05, 1)

                Case 2

                Case 3
                    frmwr.dateiKennlinieWR &= Mid(strProjekt, a05, 1)


                ' Empty cases take no action and Visual Basic cases do not fall through, so fields
                ' 4 and 5 are dropped and field 6 alone feeds strVerlust1.
                Case 4
                Case 5
                Case 6
                    strVerlust1 &= Mid(strProjekt, a05, 1)

                Case 7
                    strVerlust2 &= Mid(strProjekt, a05, 1)

                ' Field 8 is skipped, so the loss fields map to boxes 1, 2, 4, 5 and 6 and no
                ' third loss is read.
                Case 8

                Case 9
                    strVerlust4 &= Mid(strProjekt, a05, 1)

                Case 10
                    strVerlust5 &= Mid(strProjekt, a05, 1)

                Case 11
                    strVerlust6 &= Mid(strProjekt, a05, 1)

                Case 12
                    strInvName &= Mid(strProjekt, a05, 1)

                Case 13
                    strDBNam &= Mid(strProjekt, a05, 1)

                Case 14
                    ' The digits are read one at a time; the first one (just after ";") starts
                    ' the number, each further one shifts it a place. A non-digit character
                    ' throws here, outside the Try below.
                    intmodulanzahl = If(Mid(strProjekt, a05 - 1, 1) = ";", 0, intmodulanzahl * 10) + CInt(Mid(strProjekt, a05, 1))

                Case 15
                Case 16
                    ' The single character of field 16 picks a mounting radio button by digit 1, 2
                    ' or 3; any other digit leaves the buttons as they were, and a non-digit
                    ' throws in CDbl outside the Try below.
                    If CDbl(Mid(strProjekt, a05, 1)) = 1 Then radAUFfrei.Checked = True
                    If CDbl(Mid(strProjekt, a05, 1)) = 2 Then radAuf3cmneu.Checked = True
                    If CDbl(Mid(strProjekt, a05, 1)) = 3 Then radAUfisoliert.Checked = True
                Case 17
                    ' Field 17 sets wrUsing with digit 1 or 2; other digits leave it unchanged.
                    If CDbl(Mid(strProjekt, a05, 1)) = 1 Then frmwr.wrUsing = True
                    If CDbl(Mid(strProjekt, a05, 1)) = 2 Then frmwr.wrUsing = False
            End Select
        Next
        ' The loss strings are converted only after the loop; CDbl follows the current culture, so
        ' "2,5" reads as 2.5 under a German culture.
        tboVerlust1.Value = CDec(CDbl(strVerlust1))
        tboVerlust2.Value = CDec(CDbl(strVerlust2))
        tboVerlust4.Value = CDec(CDbl(strVerlust4))
        tboVerlust5.Value = CDec(CDbl(strVerlust5))
        tboVerlust6.Value = CDec(CDbl(strVerlust6))

        ' The names from fields 13 and 12 are passed to NameSuchen and invnamesuchen on new
        ' objects before the data file is read.
        Dim vb As New datenbank    'Datenbank vorbereiten
        vb.NameSuchen(strDBNam)
        Dim wahlinv As New inverterdb
        wahlinv.invnamesuchen(strInvName)
        ' berechnetOK is cleared here whether or not the data file then loads.
        berechnetOK = False

        ' Only the data file read is guarded; a failure shows message 261 with the exception text,
        ' and the fields set above stay in place.
        Try
            vergleich2Dateilesen(strDateiname, True)
        Catch ex As Exception
            MsgBox(res.Read_ResX(language, 261) & Chr(13) & ex.Message, MsgBoxStyle.Critical) 'Fehler bei Datei:
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' One output row is built per input row, with Nummer set to the row's position from 0, which
    ''' is what VergleichsDia2Erstellen filters on. Rows are appended to dtVergleich2Berechnung
    ''' without clearing it first, and dblInvPowerSumme is only added to, so both carry over from
    ''' any earlier run unless the caller resets them.
    ''' </summary>
    Public Sub vergleich2Berechnung()
        Dim Daterow, Newrow As DataRow
        Dim ptotdiodenkd As Double

        Dim i As Integer = 0
        Dim leide As Double
        Dim induSZ As Double
        ' With no input rows it shows message 211, calls buttonKickOn and returns before any
        ' global is touched.
        If dtvergleich2.Rows.Count < 1 Then

            MsgBox(res.Read_ResX(language, 211))
            buttonKickOn()
            Exit Sub
        End If
        Daterow = dtvergleich2.NewRow()
        Dim checkpoint As Integer = dtvergleich2.Rows.Count + 1
        pmppZ = 0
        pmppVZ = 0
        pmppMax = 0
        pmppVMax = 0
        ptotMax = 0
        tmodMax = 0
        tmesMax = 0
        imppMax = 0
        maxumpp = 0.0!

        For Each Daterow In dtvergleich2.Rows
            Newrow = dtVergleich2Berechnung.NewRow()

            ' Rows with Ptot 0 get zero power, voltage and current, which also keeps Math.Log from
            ' being called on 0 in the formulas below.
            If Daterow("Ptot") = 0 Then

                Newrow("Nummer") = i
                Newrow("Zeit") = Daterow("Zeit")
                Newrow("Ptot") = 0
                Newrow("Tmes") = Daterow("Tmes")
                Newrow("Pmpp") = 0.0
                Newrow("U") = 0.0
                Newrow("I") = 0.0
            Else

                Newrow("Nummer") = i
                Newrow("Zeit") = Daterow("Zeit")
                Newrow("Ptot") = Daterow("Ptot") ' für langfristige Messungen (Mittelwerte Ptot und tmes)
                Newrow("Tmes") = Daterow("Tmes")

                ' Umrechnung für Solarmodule
                ptotdiodenkd = Daterow("Ptot") * Math.Log((intQualitaet * Daterow("Ptot"))) / ((intQualitaet_1 * Daterow("Ptot") ^ 2) + (Daterow("Ptot") * intQualitaet_2) + intQualitaet_3) / intQualitaet_4 * 100


                If boolSolarmodulgewählt = False Then

                    modulimppberechnet = 0.0
                    modulumppberechnet = 0.0
                    modulleistungberechnet = 0.0

                    ' alphaU is the coefficient divided by 1000 and by Umpp, negated; alphaI is
                    ' the coefficient divided by 1000 and by Impp; both give a relative change per
                    ' unit of Tmes away from 25.
                    alphaU = (aU / 1000) * -1 / dblmodulUmpp
                    alphaI = (aI / 1000) / dblmodulImpp
                    modulumppberechnet = (ptotdiodenkd / 100) * (dblmodulUmpp * (Math.Log(Daterow("Ptot")) / Math.Log(1000)) * (1 + (alphaU * (Daterow("Tmes") - 25))))
                    modulimppberechnet = (ptotdiodenkd / 100) * ((dblmodulImpp * (Daterow("Ptot") / 1000)) * (1 + (alphaI * (Daterow("Tmes") - 25))))
                    modulleistungberechnet = modulumppberechnet * modulimppberechnet
                Else
                    modulimppberechnet = 0.0
                    modulumppberechnet = 0.0
                    modulleistungberechnet = 0.0

                    alphaU = (dblmodulTkU / 1000) * -1 / dblmodulUmpp

                    alphaI = (dblmodulTkI / 1000) / dblmodulImpp
                    ' Voltage follows ln(Ptot)/ln(1000) and current Ptot/1000, both 1 at Ptot
                    ' 1000, so Ptot 1000 and Tmes 25 give exactly Umpp and Impp. At Ptot 500 and
                    ' Tmes 25 the voltage factor is ln 500 / ln 1000 ≈ 6.215 / 6.908 ≈ 0.90 and
                    ' the current factor 0.5, so the power is about 0.45 of Umpp times Impp.
                    modulumppberechnet = dblmodulUmpp * (Math.Log(Daterow("Ptot")) / Math.Log(1000)) * (1 + (alphaU * (Daterow("Tmes") - 25)))
                    modulimppberechnet = dblmodulImpp * (Daterow("Ptot") / 1000) * (1 + (alphaI * (Daterow("Tmes") - 25)))
                    modulleistungberechnet = modulumppberechnet * modulimppberechnet

                End If
                If boolInvertergewählt = True Then
                    If modulleistungberechnet = 0 Then
                        leide = 0
                    Else
                        'INVERTEREFFIZIENZ 
                        induSZ = (modulleistungberechnet / (dblInvNomPower * 1000)) * 100
                        ' induSZ is the module power as a percentage of dblInvNomPower times 1000.
                        ' Select Case takes the first matching band and To ranges include both
                        ' ends, so 7 falls under Is <= 7, 13 under 7 To 13 and 25 under 13 To 25.
                        ' Example: power 300 with dblInvNomPower 2 gives 300 / 2000 * 100 = 15, so
                        ' leide = 300 / 100 * dblInvEff20 = 3 * dblInvEff20.
                        Select Case induSZ

                            Case Is <= 7
                                leide = (modulleistungberechnet / 100 * dblInvEff5)

                            Case 7 To 13
                                leide = (modulleistungberechnet / 100 * dblInvEff10)

                            Case 13 To 25
                                leide = (modulleistungberechnet / 100 * dblInvEff20)

                            Case 25 To 35
                                leide = (modulleistungberechnet / 100 * dblInvEff30)

                            Case 35 To 75
                                leide = (modulleistungberechnet / 100 * dblInvEff50)

                            Case Is > 75
                                leide = (modulleistungberechnet / 100 * dblInvEff100)

                        End Select
                        'ENDE INVERTEREFFIZIENZ   

                    End If
                Else
                    ' Without an inverter the power passes through unchanged: P / 100 * 100 = P.
                    leide = (modulleistungberechnet / 100) * 100 '100% Effizient wenn nicht ausgewählt
                End If

                ' The efficiency-weighted power of each nonzero row is summed here; leide is not
                ' written to the output row.
                dblInvPowerSumme += leide

                Newrow("Pmpp") = (modulumppberechnet * modulimppberechnet) * intmodulanzahl

                Newrow("U") = modulumppberechnet

            End If
            If Newrow("U") = 0 Then
                Newrow("I") = Format(0, "f2")
            Else
                Newrow("I") = modulimppberechnet
            End If

            dtVergleich2Berechnung.Rows.Add(Newrow)
            i += 1

        Next
    End Sub

    ''' <summary>
    ''' Binds one day's rows to chartVergleich2: the raw dtvergleich2 when Prjdatei2 is False, the
    ''' computed dtVergleich2Berechnung when True. The day is the TagesArray2 entry at
    ''' Tagesposition2, which chrtag "+" or "-" moves by one.
    ''' </summary>
    Public Sub VergleichsDia2Erstellen(ByVal starttag As Date, ByVal tagvor As Date, Optional ByVal Prjdatei2 As Boolean = False, Optional ByVal chrtag As String = "", Optional ByVal Tagesindex As Integer = -1)
        ' Tages (kWh) und Lastverlauf
        Dim j1 As Integer = 0
        Dim ci As Globalization.CultureInfo

        ' The title is cleared on each call, so the checkbox names appended below start from
        ' empty.
        With Me.chartVergleich2.Titles(0)
            .Text = ""
            .Font = New Font("Arial", 14) ' Standardmäßig Chartfont
            .Alignment = StringAlignment.Center
        End With


        If Tagesindex > -1 Then
            Tagesposition2 = Tagesindex
        End If

        If Prjdatei2 = False Then
            chartVergleich2.Titles(0).Text = res.Read_ResX(language, 234) & " " & starttag.Date
            chartVergleich2.Series(0).Legend = res.Read_ResX(language, 55)
            chartVergleich2.Series(1).Legend = res.Read_ResX(language, 95)
            chartVergleich2.AxisY.Title.Text = res.Read_ResX(language, 55)
            chartVergleich2.AxisY2.Title.Text = res.Read_ResX(language, 95)

        Else
            If cbVergleich2Ptot.Checked = True Then
                chartVergleich2.Titles(0).Text = chartVergleich2.Titles(0).Text & res.Read_ResX(language, 55) & " "
            End If
            If cbVergleich2Tmes.Checked = True Then

                chartVergleich2.Titles(0).Text = chartVergleich2.Titles(0).Text & res.Read_ResX(language, 95) & " "
            End If
            If cbVergleich2pmpp.Checked = True Then
                chartVergleich2.Titles(0).Text = chartVergleich2.Titles(0).Text & "Leistung "
            End If
            If cbVergleich2I.Checked = True Then
                chartVergleich2.Titles(0).Text = chartVergleich2.Titles(0).Text & "Strom "
            End If
            If cbVergleich2U.Checked = True Then
                chartVergleich2.Titles(0).Text = chartVergleich2.Titles(0).Text & "Spannung "
            End If
            chartVergleich2.Titles(0).Text = chartVergleich2.Titles(0).Text & " " & starttag.Date
        End If
        ' Numbers and times on the chart are formatted German-style whatever the machine culture
        ' is.
        ci = New Globalization.CultureInfo("de-DE")
        chartVergleich2.Culture = ci

        chartVergleich2.Gallery = Gallery.Area
        chartVergleich2.AxisX.Gridlines = True
        chartVergleich2.AxisX.LabelsFormat.Format = AxisFormat.Time
        chartVergleich2.AxisX.Title.Font = New Font("Arial", 10, FontStyle.Regular)
        chartVergleich2.AxisY.Interlaced = True
        chartVergleich2.AxisY.MinorGridlines = False
        chartVergleich2.AxisY.LabelsFormat.Decimals = 0
        chartVergleich2.AxisY.TextColor = Color.Blue
        Try
            ' diaText2 lists checked names in the order Ptot, Tmes, Pmpp, U, I, each ending in
            ' ";", so the first two become the primary and secondary axis titles and the two
            ' series legends; with one box checked, strarr(1) is empty. With none checked diaText2
            ' returns Nothing, Split throws, and the empty Catch keeps whatever titles were set
            ' before.
            Dim strarr() As String = diaText2.Split(";")
            chartVergleich2.AxisY2.Title.Text = strarr(1)
            chartVergleich2.AxisY.Title.Text = strarr(0)
            chartVergleich2.SerLeg(0) = strarr(0)
            chartVergleich2.SerLeg(1) = strarr(1)
        Catch ex As Exception

        End Try
        chartVergleich2.AxisY.Title.Font = New Font("Arial", 10, FontStyle.Regular)


        chartVergleich2.AxisY.Title.TextColor = Color.Blue
        chartVergleich2.AxisY2.Title.Font = New Font("Arial", 10, FontStyle.Regular)
        chartVergleich2.AxisY2.Title.TextColor = Color.Green
        chartVergleich2.AxisY2.TextColor = Color.Green
        chartVergleich2.AxisY2.Visible = True
        chartVergleich2.AxisY2.TickMark = TickMark.Cross
        chartVergleich2.AxisY2.MinorTickMark = TickMark.Cross
        chartVergleich2.AxisY2.LabelsFormat.Decimals = 0

        chartVergleich2.AxisY2.Gridlines = True
        chartVergleich2.AxisY2.MinorGridlines = True

        chartVergleich2.ToolBar = False
        chartVergleich2.DataEditor = True
        chartVergleich2.ToolBarObj.RemoveAt(5, 11)

        chartVergleich2.SerLegBox = True 'serienlegBox
        chartVergleich2.SerLegBoxObj.Docked = CType(258, Docked)

        chartVergleich2.DataSourceSettings.DataStyle = CType(64, DataStyle)

        chartVergleich2.Series(0).YAxis = YAxis.PrimaryY
        chartVergleich2.Series(1).YAxis = YAxis.SecondaryY
        chartVergleich2.Series(0).Color = Color.Blue
        chartVergleich2.Series(1).Color = Color.Green

        If chrtag.Equals("+") Then
            Tagesposition2 = Tagesposition2 + 1
        ElseIf chrtag.Equals("-") Then
            Tagesposition2 = Tagesposition2 - 1
        End If

        ' Tagesindex is applied again after the "+" or "-" step, so a given index always wins over
        ' chrtag.
        If Tagesindex > -1 Then
            Tagesposition2 = Tagesindex
        End If


        If Prjdatei2 = False Then
            Try
                ' Both bounds are strict, so a row whose Nummer equals a TagesArray2 entry belongs
                ' to neither neighbouring day. A position past either end of the array throws and
                ' is reported as no data, leaving the earlier data source bound.
                dtvergleich2.DefaultView.RowFilter = "Nummer >" & TagesArray2(Tagesposition2) & " And Nummer <" & TagesArray2(Tagesposition2 + 1)
            Catch ex As Exception
                MessageBox.Show("No data for this day!", "No Data", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try
        Else

            Try
                dtVergleich2Berechnung.DefaultView.RowFilter = "Nummer >" & TagesArray2(Tagesposition2) & " And Nummer <" & TagesArray2(Tagesposition2 + 1)
            Catch ex As Exception
                MessageBox.Show("No data for this day!", "No Data", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try


        End If
        ' Entries 0 and 1 get fixed DataType values on every call; entries 2 to 6 are set per mode
        ' below.
        chartVergleich2.DataType(0) = CType(-2, DataType)
        chartVergleich2.DataType(1) = CType(1, DataType)

        If Prjdatei2 = False Then
            chartVergleich2.DataType(2) = CType(2, DataType)
            chartVergleich2.DataType(3) = CType(2, DataType)
            chartVergleich2.DataType(4) = CType(-2, DataType)
            chartVergleich2.DataType(5) = CType(-2, DataType)
            chartVergleich2.DataType(6) = CType(-2, DataType)
            chartVergleich2.DataSource = dtvergleich2.DefaultView
        Else
            ' If no box is checked, Ptot and Tmes are checked so the computed view has columns to
            ' show; the title was built before this, so on this call it lists neither.
            If cbVergleich2I.Checked = False And cbVergleich2pmpp.Checked = False And cbVergleich2Ptot.Checked = False And cbVergleich2Tmes.Checked = False And cbVergleich2U.Checked = False Then


                cbVergleich2Ptot.Checked = True
                cbVergleich2Tmes.Checked = True

            End If
            If cbVergleich2Ptot.Checked = True Then
                chartVergleich2.DataType(2) = CType(2, DataType)
            Else
                chartVergleich2.DataType(2) = CType(-2, DataType)
            End If

            If cbVergleich2Tmes.Checked = True Then
                chartVergleich2.DataType(3) = CType(2, DataType)
            Else
                chartVergleich2.DataType(3) = CType(-2, DataType)

            End If

            If cbVergleich2pmpp.Checked = True Then
                chartVergleich2.DataType(4) = CType(2, DataType)
            Else
                chartVergleich2.DataType(4) = CType(-2, DataType)

            End If

            If cbVergleich2I.Checked = True Then
                chartVergleich2.DataType(5) = CType(2, DataType)
            Else
                chartVergleich2.DataType(5) = CType(-2, DataType)

            End If

            If cbVergleich2U.Checked = True Then
                chartVergleich2.DataType(6) = CType(2, DataType)
            Else
                chartVergleich2.DataType(6) = CType(-2, DataType)

            End If
            chartVergleich2.DataSource = dtVergleich2Berechnung.DefaultView
        End If
    End Sub

    ''' <summary>
    ''' Builds the names checked among the first comparison's boxes, each followed by ";": Ptot and
    ''' Pmpp checked give "Ptot;Pmpp;". The function name is the result variable and starts as
    ''' Nothing, so with nothing checked the result is Nothing rather than an empty string.
    ''' </summary>
    Public Function Diatext1() As String
        If cbVergleich1Ptot.Checked = True Then
            Diatext1 = Diatext1 & "Ptot" & ";"
        End If

        If cbVergleich1tmes.Checked = True Then
            Diatext1 = Diatext1 & "Tmes" & ";"
        End If

        If cbVergleich1Pmpp.Checked = True Then
            Diatext1 = Diatext1 & "Pmpp" & ";"
        End If

        If cbVergleich1U.Checked = True Then
            Diatext1 = Diatext1 & "U" & ";"
        End If

        If cbVergleich1I.Checked = True Then
            Diatext1 = Diatext1 & "I" & ";"
        End If

    End Function

    ''' <summary>
    ''' Works like Diatext1 on the second comparison's boxes; VergleichsDia2Erstellen splits its
    ''' result for axis titles and legends.
    ''' </summary>
    Public Function diaText2() As String
        If cbVergleich2Ptot.Checked = True Then
            diaText2 = diaText2 & "Ptot" & ";"
        End If

        If cbVergleich2Tmes.Checked = True Then
            diaText2 = diaText2 & "Tmes" & ";"
        End If

        If cbVergleich2pmpp.Checked = True Then
            diaText2 = diaText2 & "Pmpp" & ";"
        End If

        If cbVergleich2U.Checked = True Then
            diaText2 = diaText2 & "U" & ";"
        End If

        If cbVergleich2I.Checked = True Then
            diaText2 = diaText2 & "I" & ";"
        End If

    End Function

#Region "Blättern"


    ''' <summary>
    ''' Each checked view advances pageCounter by its own step, pages with Blaettern, Blaettern7 or
    ''' Blaettern31 and records pageViewMerker. The blocks are separate Ifs, so if more than one
    ''' view is checked, more than one runs until an end-of-file case exits.
    ''' </summary>
    Private Sub btnFfwd_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFfwd.Click
        buttonKickOff()

        If menAnzTag.Checked = True Then
            ' The day view moves 3 at a time and ends once pageCounter reaches dayCounter: with
            ' dayCounter 10, pages 3, 6 and 9 continue, while 12 still pages and then shows the
            ' end message.
            pageCounter += 3

            If pageCounter >= dayCounter Then

                Blaettern()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 178)) 'End of file
                Exit Sub
            Else

                Blaettern()
                pageViewMerker = pageCounter

            End If
        End If

        If menAnzWoche.Checked = True Then
            pageCounter += 7

            ' The week pages end with the page that holds the last day, as in Blaettern7. The
            ' month view below uses a 31-day margin.
            If pageCounter + 7 > dayCounter Then
                ' With dayCounter 20, moving from 7 to 14 gives 14 + 7 = 21 > 20, so this page is
                ' shown and the end message follows.
                Blaettern7()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 178)) 'End of file
                Exit Sub
            Else

                Blaettern7()
                pageViewMerker = pageCounter

            End If
        End If

        If menAnzMonat.Checked = True Then

            ' With dayCounter 70, the step to 30 continues because 61 < 70, and the step to 60
            ' ends because 91 >= 70.
            pageCounter += 30

            If pageCounter + 31 >= dayCounter Then

                pageViewMerker = pageCounter
                Blaettern31()
                MessageBox.Show(res.Read_ResX(language, 178)) 'End of file
                Exit Sub
            Else

                Blaettern31()
                pageViewMerker = pageCounter

            End If
        End If

    End Sub

#End Region

End Class
