' Turns the rows of the measurement table into simulated module values, then into a summary.
' berechnenTabelle first checks, with yes/no prompts, that a module, an inverter and a module
' count are set. It then walks every row of table, writing module temperature, efficiency, MPP
' voltage, current, power, power after losses (pmppv) and a Fahrenheit temperature into the row,
' while adding to running sums and maxima held in form fields. Those sums fill seven rows of
' resultAllTable, scaled by the sampling interval. The rows are then copied into smaltable, and
' each set view flag redraws the result through a Blaettern method.
Imports System.Math
Partial Public Class frmPellaRix
  Inherits System.Windows.Forms.Form

#Region " Berechnungen "

  ''' <summary>
  ''' Returns False when the user declines a prompt or the table is empty, and True after a full
  ''' pass. Only the True path touches resultAllTable, smaltable and the view.
  ''' </summary>
  Private Function berechnenTabelle() As Boolean

    ' A loss factor above 1 is read as a percentage and stored back as a fraction, e.g. 97 becomes
    ' 0.97. Because the field itself changes, a second call leaves 0.97 alone. A value of exactly
    ' 1 stays as is and means no loss.
    If WRVerl > 1 Then
      WRVerl = WRVerl / 100
    End If

    ' The sums are cleared before any prompt, so a cancelled run still leaves them at zero.
    ptotZ = 0
    pmppZ = 0
    imppZ = 0
    tmodZ = 0
    tmesZ = 0
    pmppVZ = 0

    ' Declining any of these prompts returns False after buttonKickOff and then buttonKickOn,
    ' leaving the rows and results untouched.
    If Not boolSolarmodulgewählt Then
      If MessageBox.Show(res.Read_ResX(language, 544), "Information", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
        buttonKickOff()
        buttonKickOn()
        Return False
      End If
    End If

    If Not boolInvertergewählt Then

      Select Case MessageBox.Show(res.Read_ResX(language, 546), "Information", MessageBoxButtons.YesNo)

        Case Windows.Forms.DialogResult.No
          buttonKickOff()
          buttonKickOn()
          Return False
        ' Accepting without an inverter sets a nominal power of 1000 and 100 percent efficiency at
        ' every load step. boolInvertergewählt stays False, though, so each row later takes the
        ' branch that passes module power through unchanged.
        Case Windows.Forms.DialogResult.Yes
          dblInvNomPower = 1000
          dblInvEff5 = 100
          dblInvEff10 = 100
          dblInvEff20 = 100
          dblInvEff30 = 100
          dblInvEff50 = 100
          dblInvEff100 = 100
      End Select

    End If

    If intmodulanzahl = 1 Then
      If MessageBox.Show(res.Read_ResX(language, 576), res.Read_ResX(language, 452), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
        buttonKickOff()
        buttonKickOn()
        Return False
      End If
    End If

    ' An empty table ends here with only buttonKickOn, since there is nothing to sum or average.
    If table.Rows.Count < 1 Then
      MsgBox(res.Read_ResX(language, 211))
      buttonKickOn()
      berechnenTabelle = False
      Exit Function
    End If

    ' Ohne gewählte Kennlinie rechnet die Beispielkennlinie, auch wenn das Register
    ' Wechselrichter, das sie sonst anlegt, nicht gezeigt wurde.
    Call Beispielkennlinie()

    Dim row As DataRow
    row = table.NewRow
    Dim index As Integer
    Dim i As Long
    Dim j As Integer
    Dim anzahl As Integer

    Dim eta As Double
    Dim wirkungsgrad As Double
    Dim leistung As Double
    Dim invLeistung As Double

    Dim modulTemp As Integer

    Dim xx As Double
    Dim maxToLeft As Integer

    ' One more than the row count, so the progress bar stays short of 100 inside the loop; e.g. 9
    ' rows give 9 / 10 * 100 = 90 at the last row.
    anzahl = table.Rows.Count + 1

    pmppZ = 0
    pmppVZ = 0
    pmppMax = 0
    pmppVMax = 0
    ptotMax = 0
    tmodMax = 0
    tmesMax = 0
    imppMax = 0
    maxumpp = 0

    Fortschrittsleiste.Value = 0
    Fortschrittsleiste.Minimum = 0
    Fortschrittsleiste.Maximum = 100

    index = 0
    Dim y As Double

    For Each row In table.Rows

      ' Lets the form repaint and the progress bar move while the rows are processed.
      Application.DoEvents()

      index = index + 1
      ' The irradiance Ptot, converted to Integer, selects the efficiency step below.
      modulTemp = row("Ptot")

      Fortschrittsleiste.Value = Format(index / anzahl * 100, "F0")
      Fortschrittsleiste.Refresh()
      ' Module temperature rises from Tmes in proportion to irradiance: (Tmes + 100) * (1 +
      ' intAufstellung * Ptot / 1000) - 100. For example, Tmes 20, Ptot 500 and a factor of 1 give
      ' 120 * 1.5 - 100 = 80. Rows with Ptot above 0 overwrite this value further down without the
      ' 1.001 factor, so the scaled value survives only in dark rows.
      y = (row("Tmes") + 100) * (1 + intAufstellung * row("Ptot") / 1000) - 100
      row("Tmod") = Format(y * 1.001, "f2")

      If row("Ptot") = 0 Then
        row("Pmpp") = 0.0
        row("Umpp") = 0.0
        row("eta") = 0.0
        row("PmppV") = 0.0
        ' With Ptot 0 the formula reduces to Tmes itself, so Ftmod is the measured temperature in
        ' Fahrenheit, e.g. 20 gives 68.
        xx = Format(CDbl((row("Tmes") + 100) * (1 + intAufstellung * row("Ptot") / 1000) - 100), "F2")
        row("Ftmod") = xx * 9 / 5 + 32
      Else
        Try
          maxToLeft = 0

          ' dbldyneta holds one efficiency per step of 5 in irradiance. For example, 800 gives
          ' (800 - 5) / 5 = 159, and the Double index is rounded on use, so 12 gives 1.4 and thus
          ' entry 1. Below 7 the first entry is used.
          If modulTemp < 7 Then
            eta = dbldyneta(0)
            wirkungsgrad = eta
          Else
            'ansonsten wirkungsgrad die vorgegebene schrittweite 5 mit dbldyneta(...) bilden und eta rechnen
            eta = dbldyneta(Math.Floor(modulTemp - 5) / 5)
            wirkungsgrad = eta
          End If
        Catch ex As Exception
          ' An index past the end of dbldyneta lands here and takes the last entry, so irradiance
          ' beyond the array's range keeps its top efficiency.
          eta = dbldyneta(dbldyneta.Length - 1)
          wirkungsgrad = eta
        End Try

        row("eta") = Format(wirkungsgrad, "f3")

        ' wie kommt man auf Impp und Umpp?
        If (Not boolSolarmodulgewählt) Then

          modulimppberechnet = 0
          modulumppberechnet = 0
          modulleistungberechnet = 0
          ' The coefficients are percentages of the rated Umpp and Impp, applied per degree of
          ' Tmes away from 25; e.g. aU -0.3 with Umpp 30 gives alphaU -0.09.
          alphaU = (aU / 100 * dblmodulUmpp)
          alphaI = (aI / 100 * dblmodulImpp)

          ' Both branches of boolerweitereModule compute the same thing. Voltage scales with
          ' efficiency and current with irradiance over 1000, each shifted by its coefficient
          ' times (Tmes - 25), and power is their product times the loss factor. For example,
          ' efficiency 95, Umpp 30, alphaU -0.09 and Tmes 35 give 28.5 - 0.9 = 27.6.
          If Not boolerweitereModule Then

            modulumppberechnet = wirkungsgrad / 100 * dblmodulUmpp + alphaU * (row("Tmes") - 25)
            modulimppberechnet = dblmodulImpp * (row("Ptot") / 1000) + alphaI * (row("Tmes") - 25)
            modulleistungberechnet = modulumppberechnet * modulimppberechnet
            modulleistungberechnet *= WRVerl
          Else
            modulumppberechnet = wirkungsgrad / 100 * dblmodulUmpp + alphaU * (row("Tmes") - 25)
            modulimppberechnet = dblmodulImpp * (row("Ptot") / 1000) + alphaI * (row("Tmes") - 25)
            modulleistungberechnet = modulumppberechnet * modulimppberechnet
            modulleistungberechnet *= WRVerl
          End If


        Else
          ' Module area is length times width divided by 1,000,000, e.g. 1650 by 990 gives 1.6335.
          ' It is set here but not read in this method.
          modulflaeche = dblmodullength * dblmodulwidth / 1000000
          modulimppberechnet = 0
          modulumppberechnet = 0
          modulleistungberechnet = 0

          ' With a chosen module, the coefficients come from its own TkU and TkI instead of aU and
          ' aI; the formulas that follow match the other branch.
          alphaU = (dblmodulTkU / 100 * dblmodulUmpp)
          alphaI = (dblmodulTkI / 100 * dblmodulImpp)

          If Not boolerweitereModule Then

            modulumppberechnet = wirkungsgrad / 100 * dblmodulUmpp + alphaU * (row("Tmes") - 25)

            modulimppberechnet = dblmodulImpp * (row("Ptot") / 1000) + alphaI * (row("Tmes") - 25)

            modulleistungberechnet = modulumppberechnet * modulimppberechnet
            modulleistungberechnet *= WRVerl
          Else
            modulumppberechnet = wirkungsgrad / 100 * dblmodulUmpp + alphaU * (row("Tmes") - 25)

            modulimppberechnet = dblmodulImpp * (row("Ptot") / 1000) + alphaI * (row("Tmes") - 25)

            modulleistungberechnet = modulumppberechnet * modulimppberechnet
            modulleistungberechnet *= WRVerl
          End If
        End If

        'Hier Invertersimulation
        If boolInvertergewählt Then
          If modulleistungberechnet = 0 Then
            invLeistung = 0
          Else
            ' Module power as a percent of the nominal inverter power times 1000. For example, 600
            ' with a nominal 1 gives 60, which falls in the dblInvEff50 band.
            leistung = modulleistungberechnet / (dblInvNomPower * 1000) * 100

            ' Case blocks are tried in order, so a boundary value goes to the lower band: exactly
            ' 7 uses dblInvEff5, exactly 13 uses dblInvEff10 and exactly 75 uses dblInvEff50.
            Select Case leistung
              Case Is <= 7
                invLeistung = modulleistungberechnet / 100 * dblInvEff5
              Case 7 To 13
                invLeistung = modulleistungberechnet / 100 * dblInvEff10
              Case 13 To 25
                invLeistung = modulleistungberechnet / 100 * dblInvEff20
              Case 25 To 35
                invLeistung = modulleistungberechnet / 100 * dblInvEff30
              Case 35 To 75
                invLeistung = modulleistungberechnet / 100 * dblInvEff50
              Case Is > 75
                invLeistung = modulleistungberechnet / 100 * dblInvEff100
            End Select

          End If
        Else
          ' Without an inverter, the module power passes through at full value.
          invLeistung = modulleistungberechnet / 100 * (100)
        End If
        dblInvPowerSumme += invLeistung
        'Invertersimulation-END
        row("Pmpp") = modulumppberechnet * modulimppberechnet
        row("Umpp") = modulumppberechnet
        ' Recomputed without the 1.001 factor used above, so lit rows hold the plain model
        ' temperature.
        row("Tmod") = (row("Tmes") + 100) * (1 + intAufstellung * row("Ptot") / 1000) - 100
        ' Fahrenheit of the module temperature just computed, as in the Ptot 0 branch above.
        row("Ftmod") = row("Tmod") * 9 / 5 + 32

        'Wenn der InverterPaket ausgewählt und erweiterung EinsPmppT auch ausgewählt, bezieht sich Pmpp nicht auf das Solarmoduleingabe sonder auf die Invertereingabe.

        If frmwr.kennlinieOkWr And frmwr.wrUsing Then
          ' A voltage at or below the minimum typed into frmwr.tboWRUmin gives no output; the text
          ' is converted for the comparison.
          If row("umpp") <= frmwr.tboWRUmin.Text Then
            row("Pmppv") = 0
          Else
            If row("Pmpp") <= frmwr.intWRo2 Then
              row("pmppv") = Format(WRVerl * row("pmpp") * frmwr.intWRn2 * (1 + frmwr.cc1 * Log(row("pmpp") / frmwr.intWRo2)) / 100, "f2")
            Else
              If row("Pmpp") <= frmwr.intWRo3 Then
                row("pmppv") = Format(WRVerl * row("pmpp") * frmwr.intWRn3 * (1 + frmwr.cc2 * Log(row("pmpp") / frmwr.intWRo3)) / 100, "f2")
              Else
                If row("Pmpp") <= frmwr.intWRo4 Then
                  row("pmppv") = Format(WRVerl * row("pmpp") * frmwr.intWRn4 * (1 + frmwr.cc3 * Log(row("pmpp") / frmwr.intWRo4)) / 100, "f2")
                Else
                  If row("Pmpp") <= frmwr.intWRo5 Then
                    row("pmppv") = Format(WRVerl * row("pmpp") * frmwr.intWRn5 * (1 + frmwr.cc4 * Log(row("pmpp") / frmwr.intWRo5)) / 100, "f2")
                  Else
                    row("pmppv") = Format(WRVerl * row("pmpp") * frmwr.intWRn6 * (1 + frmwr.cc5 * Log(row("pmpp") / frmwr.intWRo6)) / 100, "f2")
                  End If
                End If
              End If
            End If
          End If
        Else
          ' Without that curve only the loss factor applies, e.g. Pmpp 200 and WRVerl 0.97 give
          ' 194.00.
          row("pmppv") = Format(WRVerl * row("pmpp"), "f2")
        End If

      End If

      ' Umpp is 0 in dark rows, so their current is written as 0 rather than the value computed
      ' for an earlier row.
      If row("Umpp") = 0 Then
        row("Impp") = Format(0, "f2")
      Else
        row("Impp") = modulimppberechnet
      End If


      ' bilden der gesamtsummen

      ptotZ = row("Ptot") + ptotZ
      pmppZ = row("Pmpp") + pmppZ
      imppZ = row("Impp") + imppZ
      tmodZ = row("Tmod") + tmodZ
      tmesZ = row("Tmes") + tmesZ
      pmppVZ = row("pmppv") + pmppVZ

      ' j counts the dark rows so that the power and current averages below leave them out.
      If row("Ptot") = 0 Then
        j = j + 1
      End If
      'bestimmung der maximalen wert für die einzellen spate
      If row("Ptot") > ptotMax Then ptotMax = row("Ptot")
      If row("Pmpp") > pmppMax Then pmppMax = row("Pmpp")
      If row("Impp") > imppMax Then imppMax = row("Impp")
      If row("Tmod") > tmodMax Then tmodMax = row("Tmod")
      If row("Tmes") > tmesMax Then tmesMax = row("Tmes")
      If row("pmppv") > pmppVMax Then pmppVMax = row("pmppv")

      If row("Umpp") > maxumpp Then maxumpp = row("Umpp")

      If invLeistung > dblInvmax Then dblInvmax = invLeistung
    Next
    ' The Fahrenheit limits of the module temperature axis, as leseDatei sets those of Tmes.
    maxFtmod = CSng(table.Compute("Max(Ftmod)", ""))
    minfmod = CDbl(table.Compute("Min(Ftmod)", ""))

    Dim row1 As DataRow
    Dim row2 As DataRow
    Dim row3 As DataRow
    Dim row4 As DataRow
    Dim row5 As DataRow
    Dim row6 As DataRow
    Dim row7 As DataRow

    ' Both result tables are emptied, but only resultAllTable is refilled here, and only when
    ' intervall is 6, 60, 1 or 10.
    resultAllTable.Rows.Clear()
    resultPartTable.Rows.Clear()
    row1 = resultAllTable.NewRow
    row2 = resultAllTable.NewRow
    row3 = resultAllTable.NewRow
    row4 = resultAllTable.NewRow
    row5 = resultAllTable.NewRow
    row6 = resultAllTable.NewRow
    row7 = resultAllTable.NewRow

    ' The divisor turns a sum of power samples into the Wh and Ah written beside the totals. It is
    ' 10 for intervall 6, as if samples were a tenth of an hour apart, 1 for 60, 60 for 1 and 360
    ' for 10.
    If intervall = 6 Then

      row1("Bezeichnung") = res.Read_ResX(language, 264)
      row1("Gesamt") = Format(ptotZ / 10, "n")
      row1("Einheit1") = " Wh/m²"
      ' After For Each, row still holds the last table row, so its Nummer is the count base. For
      ' example, Nummer 144 with 60 dark rows divides by 144 - 60 + 1 = 85.
      row1("Durchschnitt") = Format(ptotZ / (row("Nummer") - j + 1), "n")
      row1("Einheit2") = " W/m²"
      row1("Maximum") = Format(ptotMax, "n")
      row1("Einheit3") = " W/m²"
      resultAllTable.Rows.Add(row1)

      row2("Bezeichnung") = res.Read_ResX(language, 278)
      row2("Gesamt") = Format(pmppZ / 10, "n")
      row2("Einheit1") = " Wh"
      row2("Durchschnitt") = Format(pmppZ / (row("Nummer") - j + 1), "n")
      row2("Einheit2") = " W"
      row2("Maximum") = Format(pmppMax, "n")
      row2("Einheit3") = " W"
      resultAllTable.Rows.Add(row2)

      row3("Bezeichnung") = res.Read_ResX(language, 268)
      row3("Gesamt") = Format(imppZ / 10, "n")
      row3("Einheit1") = " Ah"
      row3("Durchschnitt") = Format(imppZ / (row("Nummer") - j + 1), "n")
      row3("Einheit2") = " A"
      row3("Maximum") = Format(imppMax, "n")
      row3("Einheit3") = " A"
      resultAllTable.Rows.Add(row3)

      row4("Bezeichnung") = res.Read_ResX(language, 266)
      row4("Gesamt") = "-"
      row4("Einheit1") = "-"
      ' Temperature averages divide by Nummer alone, so dark rows count here.
      row4("Durchschnitt") = Format(tmesZ / row("Nummer"), "n")
      row4("Einheit2") = " °C"
      row4("Maximum") = Format(tmesMax, "n")
      row4("Einheit3") = " °C"
      resultAllTable.Rows.Add(row4)

      row5("Bezeichnung") = res.Read_ResX(language, 269)
      row5("Gesamt") = "-"
      row5("Einheit1") = "-"
      row5("Durchschnitt") = Format(tmodZ / row("Nummer"), "n")
      row5("Einheit2") = " °C"
      row5("Maximum") = Format(tmodMax, "n")
      row5("Einheit3") = " °C"
      resultAllTable.Rows.Add(row5)

      row6("Bezeichnung") = res.Read_ResX(language, 279)
      row6("gesamt") = Format(pmppVZ / 10, "n")
      row6("Einheit1") = " Wh"
      row6("Durchschnitt") = Format(pmppVZ / (row("Nummer") - j + 1), "n")
      row6("Einheit2") = " W"
      row6("Maximum") = Format(pmppVMax, "n")
      row6("Einheit3") = " W"
      resultAllTable.Rows.Add(row6)

      row7("Bezeichnung") = res.Read_ResX(language, 280)
      ' The loss row takes its total and average from the difference of the sums. Its maximum is
      ' the difference of the two column maxima, which may come from different rows.
      row7("Gesamt") = Format((pmppZ - pmppVZ) / 10, "n")
      row7("Einheit1") = " Wh"
      row7("Durchschnitt") = Format((pmppZ - pmppVZ) / (row("Nummer") - j + 1), "n")
      row7("Einheit2") = " W"
      row7("Maximum") = Format(pmppMax - pmppVMax, "n")
      row7("Einheit3") = " W"
      resultAllTable.Rows.Add(row7)
    Else
      If intervall = 60 Then
        row1("Bezeichnung") = res.Read_ResX(language, 264)
        row1("Gesamt") = Format(ptotZ, "n")
        row1("Einheit1") = " Wh/m²"
        row1("Durchschnitt") = Format(ptotZ / (row("Nummer") - j + 1), "n")
        row1("Einheit2") = " W/m²"
        row1("Maximum") = Format(ptotMax, "n")
        row1("Einheit3") = " W/m²"
        resultAllTable.Rows.Add(row1)

        row2("Bezeichnung") = res.Read_ResX(language, 278)
        row2("Gesamt") = Format(pmppZ, "n")
        row2("Einheit1") = " Wh"
        row2("Durchschnitt") = Format(pmppZ / (row("Nummer") - j + 1), "n")
        row2("Einheit2") = " W"
        row2("Maximum") = Format(pmppMax, "n")
        row2("Einheit3") = " W"
        resultAllTable.Rows.Add(row2)

        row3("Bezeichnung") = res.Read_ResX(language, 268)
        row3("Gesamt") = Format(imppZ, "n")
        row3("Einheit1") = " Ah"
        row3("Durchschnitt") = Format(imppZ / (row("Nummer") - j + 1), "n")
        row3("Einheit2") = " A"
        row3("Maximum") = Format(imppMax, "n")
        row3("Einheit3") = " A"
        resultAllTable.Rows.Add(row3)

        row4("Bezeichnung") = res.Read_ResX(language, 266)
        row4("Gesamt") = "-"
        row4("Einheit1") = "-"
        row4("Durchschnitt") = Format(tmesZ / row("Nummer"), "n")
        row4("Einheit2") = " °C"
        row4("Maximum") = Format(tmesMax, "n")
        row4("Einheit3") = " °C"
        resultAllTable.Rows.Add(row4)

        row5("Bezeichnung") = res.Read_ResX(language, 269)
        row5("Gesamt") = "-"
        row5("Einheit1") = "-"
        row5("Durchschnitt") = Format(tmodZ / row("Nummer"), "n")
        row5("Einheit2") = " °C"
        row5("Maximum") = Format(tmodMax, "n")
        row5("Einheit3") = " °C"
        resultAllTable.Rows.Add(row5)

        row6("Bezeichnung") = res.Read_ResX(language, 279)
        row6("Gesamt") = Format(pmppVZ, "n")
        row6("Einheit1") = " Wh"
        row6("Durchschnitt") = Format(pmppVZ / (row("Nummer") - j + 1), "n")
        row6("Einheit2") = " W"
        row6("Maximum") = Format(pmppVMax, "n")
        row6("Einheit3") = " W"
        resultAllTable.Rows.Add(row6)

        row7("Bezeichnung") = res.Read_ResX(language, 280)
        row7("Gesamt") = Format(pmppZ - pmppVZ, "n")
        row7("Einheit1") = " Wh"
        row7("Durchschnitt") = Format((pmppZ - pmppVZ) / (row("Nummer") - j + 1), "n")
        row7("Einheit2") = " W"
        row7("Maximum") = Format(pmppMax - pmppVMax, "n")
        row7("Einheit3") = " W"
        resultAllTable.Rows.Add(row7)
      Else
        If intervall = 1 Then
          row1("Bezeichnung") = res.Read_ResX(language, 264)
          row1("Gesamt") = Format(ptotZ / 60, "n")
          row1("Einheit1") = " Wh/m²"
          row1("Durchschnitt") = Format(ptotZ / (row("Nummer") - j + 1), "n")
          row1("Einheit2") = " W/m²"
          row1("Maximum") = Format(ptotMax, "n")
          row1("Einheit3") = " W/m²"
          resultAllTable.Rows.Add(row1)

          row2("Bezeichnung") = res.Read_ResX(language, 278)
          row2("Gesamt") = Format(pmppZ / 60, "n")
          row2("Einheit1") = " Wh"
          row2("Durchschnitt") = Format(pmppZ / (row("Nummer") - j + 1), "n")
          row2("Einheit2") = " W"
          row2("Maximum") = Format(pmppMax, "n")
          row2("Einheit3") = " W"
          resultAllTable.Rows.Add(row2)

          row3("Bezeichnung") = res.Read_ResX(language, 268)
          row3("Gesamt") = Format(imppZ / 60, "n")
          row3("Einheit1") = " Ah"
          row3("Durchschnitt") = Format(imppZ / (row("Nummer") - j + 1), "n")
          row3("Einheit2") = " A"
          row3("Maximum") = Format(imppMax, "n")
          row3("Einheit3") = " A"
          resultAllTable.Rows.Add(row3)

          row4("Bezeichnung") = res.Read_ResX(language, 266)
          row4("Gesamt") = "-"
          row4("Einheit1") = "-"
          row4("Durchschnitt") = Format(tmesZ / row("Nummer"), "n")
          row4("Einheit2") = " °C"
          row4("Maximum") = Format(tmesMax, "n")
          row4("Einheit3") = " °C"
          resultAllTable.Rows.Add(row4)

          row5("Bezeichnung") = res.Read_ResX(language, 269)
          row5("Gesamt") = "-"
          row5("Einheit1") = "-"
          row5("Durchschnitt") = Format(tmodZ / row("Nummer"), "n")
          row5("Einheit2") = " °C"
          row5("Maximum") = Format(tmodMax, "n")
          row5("Einheit3") = " °C"
          resultAllTable.Rows.Add(row5)

          row6("Bezeichnung") = res.Read_ResX(language, 279)
          row6("gesamt") = Format(pmppVZ / 60, "n")
          row6("Einheit1") = " Wh"
          row6("Durchschnitt") = Format(pmppVZ / (row("Nummer") - j + 1), "n")
          row6("Einheit2") = " W"
          row6("Maximum") = Format(pmppVMax, "n")
          row6("Einheit3") = " W"
          resultAllTable.Rows.Add(row6)

          row7("Bezeichnung") = res.Read_ResX(language, 280)
          row7("Gesamt") = Format((pmppZ - pmppVZ) / 60, "n")
          row7("Einheit1") = " Wh"
          row7("Durchschnitt") = Format((pmppZ - pmppVZ) / (row("Nummer") - j + 1), "n")
          row7("Einheit2") = " W"
          row7("Maximum") = Format(pmppMax - pmppVMax, "n")
          row7("Einheit3") = " W"
          resultAllTable.Rows.Add(row7)
        Else
          If intervall = 10 Then
            row1("Bezeichnung") = res.Read_ResX(language, 264)
            row1("Gesamt") = Format(ptotZ / 360, "n")
            row1("Einheit1") = " Wh/m²"
            row1("Durchschnitt") = Format(ptotZ / (row("Nummer") - j + 1), "n")
            row1("Einheit2") = " W/m²"
            row1("Maximum") = Format(ptotMax, "n")
            row1("Einheit3") = " W/m²"
            resultAllTable.Rows.Add(row1)

            row2("Bezeichnung") = res.Read_ResX(language, 278)
            row2("Gesamt") = Format(pmppZ / 360, "n")
            row2("Einheit1") = " Wh"
            row2("Durchschnitt") = Format(pmppZ / (row("Nummer") - j + 1), "n")
            row2("Einheit2") = " W"
            row2("Maximum") = Format(pmppMax, "n")
            row2("Einheit3") = " W"
            resultAllTable.Rows.Add(row2)

            row3("Bezeichnung") = res.Read_ResX(language, 268)
            row3("Gesamt") = Format(imppZ / 360, "n")
            row3("Einheit1") = " Ah"
            row3("Durchschnitt") = Format(imppZ / (row("Nummer") - j + 1), "n")
            row3("Einheit2") = " A"
            row3("Maximum") = Format(imppMax, "n")
            row3("Einheit3") = " A"
            resultAllTable.Rows.Add(row3)

            row4("Bezeichnung") = res.Read_ResX(language, 266)
            row4("Gesamt") = "-"
            row4("Einheit1") = "-"
            row4("Durchschnitt") = Format(tmesZ / row("Nummer"), "n")
            row4("Einheit2") = " °C"
            row4("Maximum") = Format(tmesMax, "n")
            row4("Einheit3") = " °C"
            resultAllTable.Rows.Add(row4)

            row5("Bezeichnung") = res.Read_ResX(language, 269)
            row5("Gesamt") = "-"
            row5("Einheit1") = "-"
            row5("Durchschnitt") = Format(tmodZ / row("Nummer"), "n")
            row5("Einheit2") = " °C"
            row5("Maximum") = Format(tmodMax, "n")
            row5("Einheit3") = " °C"
            resultAllTable.Rows.Add(row5)

            row6("Bezeichnung") = res.Read_ResX(language, 279)
            row6("gesamt") = Format(pmppVZ / 360, "n")
            row6("Einheit1") = " Wh"
            row6("Durchschnitt") = Format(pmppVZ / (row("Nummer") - j + 1), "n")
            row6("Einheit2") = " W"
            row6("Maximum") = Format(pmppVMax, "n")
            row6("Einheit3") = " W"
            resultAllTable.Rows.Add(row6)

            row7("Bezeichnung") = res.Read_ResX(language, 280)
            row7("Gesamt") = Format((pmppZ - pmppVZ) / 360, "n")
            row7("Einheit1") = " Wh"
            row7("Durchschnitt") = Format((pmppZ - pmppVZ) / (row("Nummer") - j + 1), "n")
            row7("Einheit2") = " W"
            row7("Maximum") = Format(pmppMax - pmppVMax, "n")
            row7("Einheit3") = " W"
            resultAllTable.Rows.Add(row7)
          End If
        End If
      End If
    End If

    ' smaltable receives a copy of every row, since i runs from 0 to anzahl - 2, the whole table;
    ' its default view filters on Nummer = 0.
    smaltable.Clear()
    smaltable.DefaultView.RowFilter = "Nummer=0"
    For i = 0 To anzahl - 2
      smaltable.ImportRow(table.Rows(i))
    Next

    ' The success flag and return value are set before the redraw calls, which still run before
    ' the function returns.
    berechnetOK = True
    berechnenTabelle = True

    ' Each set flag redraws its own period; if more than one is set, each runs in turn. Ggeszeit
    ' also checks rad100 to match the argument 100.
    If Ttag = True Then
      Blaettern()
    End If
    If Wwoche = True Then
      Blaettern7()
    End If
    If Mmonat = True Then
      Blaettern31()
    End If
    If Ggeszeit = True Then
      Blaetternall(100)
      rad100.Checked = True
    End If


    boolberechnet = True

  End Function

#End Region

End Class
