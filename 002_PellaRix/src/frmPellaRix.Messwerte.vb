' Loads an .sld measurement file, checks it, calculates its table, and lets the user page through
' the result views. btnMesswerte_einlesen_Click resets the data and asks for a file. It then
' starts tmrStartLaden, whose tick reads the file with leseDatei and runs the time checks
' ZeitPruefer2 and ZeitPruefer1. If either check fails, all tables and flags are cleared again.
' The paging buttons move the shared pageCounter by a day, week or month step and redraw through
' Blaettern, Blaettern7 or Blaettern31. pageViewMerker keeps the last position shown, and
' einlesenOK, berechnetOK and Ggeszeit carry the load, calculation and all-time state between the
' handlers.
Imports System.Data.OleDb        'Für den direkten Zugriff auf Access-Datenbank
Imports System.Data
Imports System.Drawing.Printing  'drucken
Imports System.Drawing.Drawing2D
Imports System.Globalization.CultureInfo
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Authentication.ExtendedProtection
Imports System.DirectoryServices

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

#Region "Eventhanlder "
    ''' <summary>
    ''' Starts a new load. It clears berechnetOK, disables the buttons and resets the data before
    ''' the file dialog opens, so this happens whether or not a file is then chosen. The reading
    ''' itself is left to tmrStartLaden's tick, which runs after this handler has returned.
    ''' </summary>
    Private Sub btnMesswerte_einlesen_Click(sender As Object, e As EventArgs) Handles btnMesswerte_einlesen.Click
        berechnetOK = False
        buttonKickOff()
        Dim Fortschrittsleiste As New ProgressBar
        Fortschrittsleiste.Maximum = 1001
        Fortschrittsleiste.Minimum = 0
        Fortschrittsleiste.Value = 1

        ' Called before the dialog, so it runs even when the user then cancels.
        DatenZuruecksetzen()

        menAnzWoche.Enabled = True
        menAnzMonat.Enabled = True
        menAnzgesZeit.Enabled = True


        aktuellerpfad = Path.GetDirectoryName(Application.ExecutablePath)


        With NeuDlg
            .InitialDirectory = speicherort
            .Filter = "SLD-Dateien (*.sld)|*.sld|Alle Dateien(*.*)|*.*"
            .Title = res.Read_ResX(language, 162) ' "Select SLD-File"
            .RestoreDirectory = True
            ' On cancel, only the form and this button are enabled again, the chart is hidden and
            ' the status text is restored; the timer is not started, so nothing is read.
            If .ShowDialog() = DialogResult.Cancel Then
                MsgBox(res.Read_ResX(language, 163))
                lblStatus_Anzeige.Text = res.Read_ResX(language, 144)
                lblStatus_Anzeige.Font = regular
                ChartImpp.Visible = False
                Enabled = True
                btnMesswerte_einlesen.Enabled = True
                Exit Sub
            Else
                ' strDateiname is the shared field that tmrStartLaden_Tick, berechnung and the
                ' status texts read later.
                strDateiname = NeuDlg.FileName
            End If
        End With
        ' Reading starts on the next tick; the status text below is set first.
        tmrStartLaden.Enabled = True

        lblStatus_Anzeige.Text = res.Read_ResX(language, 164) 'geht los
        lblStatus_Anzeige.ForeColor = Color.Red

    End Sub

    ''' <summary>
    ''' Disables itself on entry, so each file selection is read exactly once.
    ''' </summary>
    Private Sub tmrStartLaden_Tick(sender As Object, e As EventArgs) Handles tmrStartLaden.Tick
        tmrStartLaden.Enabled = False

        Fortschrittsleiste.Visible = True


        ' Reads the file that btnMesswerte_einlesen_Click stored in strDateiname.
        leseDatei(strDateiname) 'einlesen und Tabelle smaltable aufbauen

        ' Shows only the part after the last backslash, e.g. "C:\daten\anlage.sld" gives
        ' "anlage.sld"; with no backslash, LastIndexOf returns -1 and the whole name is kept.
        lblStatus_Anzeige.Text = strDateiname.Substring(strDateiname.LastIndexOf("\") + 1) + " " + res.Read_ResX(language, 165) 'eingelesen
        lblStatus_Anzeige.ForeColor = Color.Black
        lblStatus_Anzeige.Font = regular


        txtabgelesen.Panels(0).Text = strDateiname.Substring(strDateiname.LastIndexOf("\") + 1) + " " + res.Read_ResX(language, 166) 'eingelesen


        Fortschrittsleiste.Visible = False

        ' Set before the checks so that a failing check below can take it back.
        einlesenOK = True
        'PrüfungAufCodefrage
        If codefrage(MacNo) = False Then ' bei ungelockten Messfirmen werden die Importzeit-Tester übersprungen
            If ZeitPruefer2() = False Then
                MessageBox.Show(res.Read_ResX(language, 317) + vbLf + res.Read_ResX(language, 297) + vbLf + res.Read_ResX(language, 298), res.Read_ResX(language, 313), MessageBoxButtons.OK, MessageBoxIcon.Error)
                einlesenOK = False ' hiermit sind alle Lesefunktionen deaktiviert
                berechnetOK = False
                dayCounter = 0
                pageCounter = 0
                smaltable.Clear()
                table.Clear()
                resultAllTable.Clear()
                resultPartTable.Clear()
                intervall = 0
                menAnz.Enabled = False
                Exit Sub

            ElseIf ZeitPruefer1(False) = False Then


                ' The second message names the MacNo that failed ZeitPruefer1.
                MessageBox.Show(res.Read_ResX(language, 318) + " " + MacNo + " " + res.Read_ResX(language, 319) + vbLf + res.Read_ResX(language, 297) + vbLf + res.Read_ResX(language, 298), res.Read_ResX(language, 313), MessageBoxButtons.OK, MessageBoxIcon.Error)

                einlesenOK = False ' hiermit sind alle Lesefunktionen deaktiviert
                berechnetOK = False
                dayCounter = 0
                pageCounter = 0
                smaltable.Clear()
                table.Clear()
                resultAllTable.Clear()
                resultPartTable.Clear()
                intervall = 0
                menAnz.Enabled = False
                ' Zweiter Zeitsetzer wird aufgerufen, der testet, ob das der GLOBALE Uhrensaz ist oder ein Für diese Anlage(Mac-Nummer) individuell zugewiesener
                ' ABER: hiermit sind im Result Window NUR die Daten des Tages (Monats|Woche) zu sehen, der der aktuelle ist !!!!
                Zeitsetzer2()
                Exit Sub

            End If

        End If

        ' Reached when codefrage(MacNo) is true or both checks pass; only then are the display
        ' menu and buttons enabled again.
        menAnz.Enabled = True
        buttonKickOn()

    End Sub

    ''' <summary>
    ''' Runs the calculation, then rebuilds the caption of dgSmaltable2. Any earlier "  Number of
    ''' moduls : " suffix is cut off first, so repeated clicks do not stack it. For example "Werte
    ''' Number of moduls : 4   Area per Modul : 1.6 m²" becomes "Werte" before the current
    ''' intmodulanzahl and modulflaeche are appended again.
    ''' </summary>
    Private Sub btnBerechnung_Click_1(sender As Object, e As EventArgs) Handles btnBerechnung.Click
        lblStatus_Anzeige.Font = regular
        lblStatus_Anzeige.ForeColor = System.Drawing.Color.Black
        Call berechnung()
        Dim modulPos As Integer = dgSmaltable2.CaptionText.IndexOf("  Number of moduls : ")
        If modulPos >= 0 Then dgSmaltable2.CaptionText = dgSmaltable2.CaptionText.Substring(0, modulPos)
        ' modulflaeche is shown to three decimals, e.g. 1.63842 becomes 1.638.
        dgSmaltable2.CaptionText = dgSmaltable2.CaptionText + "  Number of moduls : " + CStr(intmodulanzahl) + "   Area per Modul : " + CStr(Math.Round(modulflaeche, 3)) + " m²"
    End Sub
    ''' <summary>
    ''' Drives berechnenTabelle and updates the status texts. When berechnenTabelle returns False,
    ''' it exits before those texts change and before the progress bar is hidden.
    ''' </summary>
    Private Sub berechnung()
        buttonKickOff()
        lblStatus_Anzeige.Text = res.Read_ResX(language, 167) ' "Calculate table - please wait ..."
        Fortschrittsleiste.Visible = True

        If berechnenTabelle() = False Then
            Exit Sub
        End If
        lblStatus_Anzeige.Text = strDateiname.Substring(strDateiname.LastIndexOf("\") + 1) + " " + res.Read_ResX(language, 172) ' gerechnet
        txtabgelesen.Panels(0).Text = strDateiname.Substring(strDateiname.LastIndexOf("\") + 1) + " " + res.Read_ResX(language, 173) ' ist berechnet
        Fortschrittsleiste.Visible = False


    End Sub
    ''' <summary>
    ''' Füllt dbldyneta mit der Beispielkennlinie (200 Stufen zu 5 W/m²), mit der gerechnet wird,
    ''' solange keine Kennlinie gewählt ist.
    ''' </summary>
    Sub Beispielkennlinie()
        ' Only while no curve fills the table (its last step still 0): a chosen curve stays.
        If dbldyneta(dbldyneta.Length - 1) <> 0 Then Exit Sub
        ' Makes the table 200 entries long (indices 0 to 199), which is exactly what the stepped
        ' loop below fills.
        ReDim dbldyneta(199)
        ' First pass: finds the peak of the curve over every integer from 1 to 1000, so the second
        ' pass can scale to percent of that peak.
        Dim DynVmax As Double = 0
        Dim Dyneta As Double = 0
        Dim dynCounter As Integer


        For dynCounter = 1 To 1000 ' Umpp wird durchgezählt , dynCounter entspricht Umpp
            Dim Intenszitaet As Double
            Dim Isc As Double
            Dim VocT As Double
            Dim Vmpp0 As Double
            'Sample Daten für ein Z250 Panel aus dem Juli 2013 Sonnenhöchststand  ca 80° im Sommer
            Intenszitaet = 34842
            Isc = 0.0071
            VocT = 126.9
            Vmpp0 = 3803.8
            ' Curve value f(u) = u·ln(34842·u) / (0.0071·u² + 126.9·u + 3803.8), where u is
            ' dynCounter.
            Dyneta = dynCounter * Math.Log(Intenszitaet * dynCounter) / (Isc * dynCounter ^ 2 + dynCounter * VocT + Vmpp0)

            If DynVmax < Dyneta Then
                DynVmax = Dyneta
            End If
        Next
        ' Second pass: the For adds 1 and the body adds 4, so dynCounter runs 5, 10, …, 1000. That
        ' gives 200 samples, and h counts from 0 to 199.
        Dim h As Integer = 0
        For dynCounter = 5 To 1000 ' Umpp wird durchgezählt , dynCounter entspricht Umpp
            Dim Intenszitaet As Double
            Dim Isc As Double
            Dim VocT As Double
            Dim Vmpp0 As Double
            'Sample Daten für ein Z250 Panel aus dem Juli 2013 Sonnenhöchststand  ca 80° im Sommer
            Intenszitaet = 34842
            Isc = 0.0071
            VocT = 126.9
            Vmpp0 = 3803.8
            Dyneta = dynCounter * Math.Log(Intenszitaet * dynCounter) / (Isc * dynCounter ^ 2 + dynCounter * VocT + Vmpp0)


            ' The samples are a subset of the first pass's range, so every entry is at most 100;
            ' the sample at the peak gives exactly 100.
            dbldyneta(h) = 100 * (Dyneta / DynVmax)
            h = h + 1
            dynCounter = dynCounter + 4
        Next
    End Sub
    ''' <summary>
    ''' ausgewähltesTab holds the index as a string and is compared as a number. Tabs 3 and 10 are
    ''' handled first, whatever the state of Ggeszeit. After that, the navigation buttons are shown
    ''' or hidden by tab name.
    ''' </summary>
    Private Sub Register_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Register.SelectedIndexChanged
        ausgewähltesTab = Register.SelectedIndex.ToString
        ' Builds one row for dtInvmodul. It takes row 0 of dtconfig and, if that fails as a whole
        ' (e.g. dtconfig has no rows), row 0 of dtauswahl. If both fail, the grid stays empty.
        If ausgewähltesTab = 3 Then ' e3invmodul
            dtInvmodul.Rows.Clear()

            'Create Sampledata for Calculation Managment Efficiencytable
            Call Beispielkennlinie()


            Dim invrowin As DataRow
            Dim invrowout As DataRow
            ' Each column has its own Try, so a column that is missing or unconvertible gets a
            ' placeholder ("---", "--" or 0) instead of losing the whole row.
            Try ' versuchen die Werte der InvMessei Tabelle einzusetzen
                invrowout = dtconfig.Rows.Item(0)
                invrowin = dtInvmodul.NewRow

                Try
                    invrowin.Item("Name") = invrowout.Item("Name")
                Catch ex As Exception
                    invrowin.Item("Name") = "---"
                End Try

                Try
                    invrowin.Item("Type") = invrowout.Item("Type")
                Catch ex As Exception
                    invrowin.Item("Type") = "--"
                End Try

                Try
                    invrowin.Item("Nominal_Power") = invrowout.Item("Nominal_Power")
                Catch ex As Exception
                    invrowin.Item("Nominal_Power") = 0
                End Try
                Try
                    invrowin.Item("Vmpp") = invrowout.Item("Vmpp")
                Catch ex As Exception
                    invrowin.Item("Vmpp") = 0
                End Try
                Try
                    invrowin.Item("Impp") = invrowout.Item("Impp")
                Catch ex As Exception
                    invrowin.Item("Impp") = 0
                End Try
                Try
                    invrowin.Item("Impp") = invrowout.Item("Impp")
                Catch ex As Exception
                    invrowin.Item("Impp") = 0
                End Try
                Try
                    invrowin.Item("Voc") = invrowout.Item("Voc")
                Catch ex As Exception
                    invrowin.Item("Voc") = 0
                End Try
                Try
                    invrowin.Item("Isc") = invrowout.Item("Isc")
                Catch ex As Exception
                    invrowin.Item("Isc") = 0
                End Try
                Try
                    invrowin.Item("Coefficient_Voltage") = invrowout.Item("Coefficient_Voltage")
                Catch ex As Exception
                    invrowin.Item("Coefficient_Voltage") = 0
                End Try
                Try
                    invrowin.Item("Coefficient_Current") = invrowout.Item("Coefficient_Current")
                Catch ex As Exception
                    invrowin.Item("Coefficient_Current") = 0
                End Try
                Try
                    invrowin.Item("Efficiency in %") = invrowout.Item("Efficiency in %")
                Catch ex As Exception
                    invrowin.Item("Efficiency in %") = 0
                End Try
                Try
                    invrowin.Item("Length") = invrowout.Item("Length")
                Catch ex As Exception
                    invrowin.Item("Length") = 0
                End Try
                Try
                    invrowin.Item("Width") = invrowout.Item("Width")
                Catch ex As Exception
                    invrowin.Item("Width") = 0
                End Try

                ' Reached only when no exception escaped the per-column blocks; the grid is then
                ' bound to the one-row table.
                dtInvmodul.Rows.Add(invrowin)
                dgvInvModul.ColumnHeadersHeight = 15
                dgvInvModul.DataSource = dtInvmodul
                dgvInvModul.Refresh()
            Catch
                Try
                    ' Fallback source: the same column-by-column copy, from dtauswahl instead of
                    ' dtconfig.
                    invrowout = dtauswahl.Rows.Item(0)
                    invrowin = dtInvmodul.NewRow

                    Try
                        invrowin.Item("Name") = invrowout.Item("Name")
                    Catch ex As Exception
                        invrowin.Item("Name") = "---"
                    End Try

                    Try
                        invrowin.Item("Type") = invrowout.Item("Type")
                    Catch ex As Exception
                        invrowin.Item("Type") = "--"
                    End Try

                    Try
                        invrowin.Item("Nominal_Power") = invrowout.Item("Nominal_Power")
                    Catch ex As Exception
                        invrowin.Item("Nominal_Power") = 0
                    End Try
                    Try
                        invrowin.Item("Vmpp") = invrowout.Item("Vmpp")
                    Catch ex As Exception
                        invrowin.Item("Vmpp") = 0
                    End Try
                    Try
                        invrowin.Item("Impp") = invrowout.Item("Impp")
                    Catch ex As Exception
                        invrowin.Item("Impp") = 0
                    End Try
                    Try
                        invrowin.Item("Impp") = invrowout.Item("Impp")
                    Catch ex As Exception
                        invrowin.Item("Impp") = 0
                    End Try
                    Try
                        invrowin.Item("Voc") = invrowout.Item("Voc")
                    Catch ex As Exception
                        invrowin.Item("Voc") = 0
                    End Try
                    Try
                        invrowin.Item("Isc") = invrowout.Item("Isc")
                    Catch ex As Exception
                        invrowin.Item("Isc") = 0
                    End Try
                    Try
                        invrowin.Item("Coefficient_Voltage") = invrowout.Item("Coefficient_Voltage")
                    Catch ex As Exception
                        invrowin.Item("Coefficient_Voltage") = 0
                    End Try
                    Try
                        invrowin.Item("Coefficient_Current") = invrowout.Item("Coefficient_Current")
                    Catch ex As Exception
                        invrowin.Item("Coefficient_Current") = 0
                    End Try
                    Try
                        invrowin.Item("Efficiency in %") = invrowout.Item("Efficiency in %")
                    Catch ex As Exception
                        invrowin.Item("Efficiency in %") = 0
                    End Try
                    Try
                        invrowin.Item("Length") = invrowout.Item("Length")
                    Catch ex As Exception
                        invrowin.Item("Length") = 0
                    End Try
                    Try
                        invrowin.Item("Width") = invrowout.Item("Width")
                    Catch ex As Exception
                        invrowin.Item("Width") = 0
                    End Try

                    dtInvmodul.Rows.Add(invrowin)
                    dgvInvModul.ColumnHeadersHeight = 15
                    dgvInvModul.DataSource = dtInvmodul
                    dgvInvModul.Refresh()


                Catch ex As Exception
                End Try

            End Try

        End If

        ' Reruns the Click handler of the resolution item that is checked, which applies that
        ' layout again when this tab opens. Only the first checked item in this order is used.
        If ausgewähltesTab = 10 Then ' OVW-Settings

            If menopt1920x1080.Checked Then

                menopt1920x1080.PerformClick()
            ElseIf menopt1360x1024.Checked Then

                menopt1360x1024.PerformClick()
            ElseIf menopt1366x768.Checked Then

                menopt1366x768.PerformClick()
            ElseIf menop1280x800.Checked Then

                menop1280x800.PerformClick()
            ElseIf menopt1600x900.Checked Then

                menopt1600x900.PerformClick()
            ElseIf menopt1024x768.Checked Then

                menopt1024x768.PerformClick()
            ElseIf menopt1280x1080.Checked Then

                menopt1280x1080.PerformClick()

            End If
        End If


        ' In all-time mode, nothing further is done here; menAnzgesZeit_Click has already hidden
        ' the navigation buttons.
        If Ggeszeit = True Then ' Geszeit berechnet alle etw. aufwändigen  Charts bzw. tabellarischen Wertezuordnungen zusammenfassend für das 
            'markierte Intervall

        Else
            ' um die Anzeige beim Laden der Werte zu Beschleunigen 
            'wird aufgehört alle Seitensegmente (Tag, Woche, Monat) ständig nachzuladen
            ' somit wird Grundsätzlich mit Alle Zeit gerechnet und grundsätzlich gezeichnet        
            If dayCounter = 0 Then
                ' dayCounter 0 means no days are loaded, so the button visibility is left as it
                ' was.
                Exit Sub
            End If


            ' Tabs not named in either case keep the button visibility they had before.
            Select Case Register.SelectedTab.Name
                Case "tabEingabe", "tabResultall", "tabvergleich", "dbinverter", "tabdb"
                    ' In diesen Fällen werden die untenstehenden Buttons ausgedimmt 
                    btnRwd.Visible = False

                    btnfwd2.Visible = False
                    btnrwd2.Visible = False

                    btnFwd.Visible = False

                    btnFfwd.Visible = False
                    btnFrwd.Visible = False


                Case "tabWerte", "tabLeistung", "tabTmodTmes", "tabUmpp", "tabChart", "tabResultpart"
                    btnRwd.Visible = True
                    ' BringToFront keeps the buttons above the tab content they overlap.
                    btnRwd.BringToFront()

                    btnfwd2.Visible = True
                    btnfwd2.BringToFront()
                    btnrwd2.Visible = True
                    btnrwd2.BringToFront()
                    btnFwd.Visible = True
                    btnFwd.BringToFront()

                    btnFfwd.Visible = True
                    btnFfwd.BringToFront()
                    btnFrwd.Visible = True
                    btnFrwd.BringToFront()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Each display mode has its own independent If, so the step matches the menu item that is
    ''' checked. Every step calls the redraw with the new pageCounter before it shows any end
    ''' message.
    ''' </summary>
    Private Sub btnFwd_Click(sender As Object, e As EventArgs) Handles btnFwd.Click
        buttonKickOff()
        If menAnzTag.Checked Then

            pageCounter = pageCounter + 1

            ' The day view ends when the counter reaches dayCounter; e.g. with dayCounter 30, the
            ' end is reported on the step to pageCounter 30.
            If pageCounter >= dayCounter Then
                Blaettern()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 178)) 'Ende der Datei erreicht!
                Exit Sub
            Else
                Blaettern()
                pageViewMerker = pageCounter
            End If
        End If

        If menAnzWoche.Checked Then

            pageCounter = pageCounter + 1
            ' The week window is 7 days, so the end is reported once the window holds the last
            ' day. For example, with dayCounter = 30 the end is reported from pageCounter 24.
            If pageCounter + 7 > dayCounter Then
                Blaettern7()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 178)) 'Ende der Datei erreicht!
                Exit Sub
            Else
                Blaettern7()
                pageViewMerker = pageCounter

            End If

        End If

        If menAnzMonat.Checked Then

            pageCounter = pageCounter + 1
            ' The month window ends when pageCounter + 31 reaches dayCounter; with dayCounter 60,
            ' the end is reported from pageCounter 29.
            If pageCounter + 31 >= dayCounter Then
                Blaettern31()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 178)) 'Ende der Datei erreicht!
                Exit Sub
            Else
                Blaettern31()
                pageViewMerker = pageCounter

            End If
        End If

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only where it is attached with AddHandler. It jumps 3
    ''' days, 7 days or 30 days, depending on the checked mode.
    ''' </summary>
    Private Sub btnFfwd_Click(sender As Object, e As EventArgs)
        buttonKickOff()
        If menAnzTag.Checked Then

            pageCounter = pageCounter + 3
            If pageCounter >= dayCounter Then
                Blaettern()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 178)) 'Ende der Datei erreicht!
                Exit Sub
            Else
                Blaettern()
                pageViewMerker = pageCounter

            End If
        End If
        If menAnzWoche.Checked Then

            pageCounter = pageCounter + 7
            ' Uses the same end test as the single week step; the counter is not clamped back.
            If pageCounter + 7 > dayCounter Then
                Blaettern7() : pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 178)) 'Ende der Datei erreicht!
                Exit Sub
            Else
                Blaettern7()
                pageViewMerker = pageCounter

            End If

        End If

        If menAnzMonat.Checked Then

            pageCounter = pageCounter + 30

            ' Here pageViewMerker is stored before Blaettern31 runs; in the other branches it is
            ' stored after the redraw.
            If pageCounter + 31 >= dayCounter Then
                pageViewMerker = pageCounter
                Blaettern31()
                MessageBox.Show(res.Read_ResX(language, 178)) 'Ende der Datei erreicht!
                Exit Sub
            Else
                Blaettern31()
                pageViewMerker = pageCounter

            End If
        End If

    End Sub

    ''' <summary>
    ''' Steps back by 1 day, 7 days or 30 days. Reaching 0 counts as the start of the file.
    ''' </summary>
    Private Sub btnRwd_Click(sender As Object, e As EventArgs) Handles btnRwd.Click
        buttonKickOff()
        If menAnzTag.Checked Then

            pageCounter = pageCounter - 1
            ' The day branch keeps the computed value: from pageCounter 0 one step gives -1, and
            ' Blaettern receives that value.
            If pageCounter <= 0 Then
                Blaettern()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 160)) 'anfang der datei bereits erreicht
                Exit Sub
            Else
                Blaettern()
                pageViewMerker = pageCounter

            End If
        End If

        If menAnzWoche.Checked Then


            pageCounter = pageCounter - 7
            ' The week and month branches draw with the computed value and then set pageCounter to
            ' 0. For example, from 5 the step gives -2, and the next step starts from 0.
            If pageCounter <= 0 Then
                Blaettern7()
                pageCounter = 0
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 160)) 'anfang der datei bereits erreicht
                Exit Sub
            Else
                Blaettern7()
                pageViewMerker = pageCounter

            End If

        End If

        If menAnzMonat.Checked Then

            pageCounter = pageCounter - 30
            If pageCounter <= 0 Then
                Blaettern31()
                pageCounter = 0
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 160)) 'anfang der datei bereits erreicht
                Exit Sub
            Else
                Blaettern31()
                pageViewMerker = pageCounter

            End If
        End If

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only where it is attached with AddHandler. It steps back 3
    ''' days, 7 days or 30 days, with the same start-of-file handling as btnRwd_Click.
    ''' </summary>
    Private Sub btnFrwd_Click(sender As Object, e As EventArgs)
        buttonKickOff()
        If menAnzTag.Checked Then

            pageCounter = pageCounter - 3
            If pageCounter <= 0 Then
                Blaettern()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 160)) 'anfang der datei bereits erreicht
                Exit Sub
            Else
                Blaettern()
                pageViewMerker = pageCounter

            End If
        End If


        If menAnzWoche.Checked Then

            pageCounter = pageCounter - 7
            If pageCounter <= 0 Then
                Blaettern7()
                pageCounter = 0
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 160)) 'anfang der datei bereits erreicht
                Exit Sub
            Else
                Blaettern7()
                pageViewMerker = pageCounter
            End If
        End If

        If menAnzMonat.Checked Then

            pageCounter = pageCounter - 30
            If pageCounter <= 0 Then
                Blaettern31()
                pageCounter = 0
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 160)) 'anfang der datei bereits erreicht
                Exit Sub
            Else
                Blaettern31()
                pageViewMerker = pageCounter

            End If
        End If


    End Sub

    Private Sub btnTablespeichern_Click(sender As Object, e As EventArgs) Handles btnTablespeichern.Click
    End Sub

    ''' <summary>
    ''' Without a finished calculation, Table_datei_erstellen is called with 1 and the buttons are
    ''' left alone. Otherwise zeilenString is emptied, the call is made with 0, and the buttons are
    ''' disabled around it.
    ''' </summary>
    Private Sub btnexport_Click(sender As Object, e As EventArgs) Handles btnexport.Click
        If berechnetOK = False Then
            Table_datei_erstellen(1)
            Exit Sub
        End If
        buttonKickOff()
        zeilenString = ""
        Table_datei_erstellen(0)
        buttonKickOn()
    End Sub
    ''' <summary>
    ''' Switches to all-time mode. It does nothing unless Anzeigenmerker is set, and otherwise it
    ''' clears the other mode flags and unticks their menu items.
    ''' </summary>
    Private Sub menAnzgesZeit_Click(sender As Object, e As EventArgs) Handles menAnzgesZeit.Click

        If Anzeigenmerker = False Then
            Exit Sub
        End If

        grpanzeigeds.Visible = True
        Ggeszeit = True
        Mmonat = False
        Wwoche = False
        Ttag = False
        menAnzgesZeit.Checked = True
        menAnzMonat.Checked = False
        menAnzTag.Checked = False
        menAnzWoche.Checked = False
        ' All-time mode has no paging, so every navigation button is hidden;
        ' Register_SelectedIndexChanged also skips its button logic while Ggeszeit is True.
        btnRwd.Visible = False
        btnFwd.Visible = False

        btnFfwd.Visible = False
        btnFrwd.Visible = False
        btnfwd2.Visible = False
        btnrwd2.Visible = False
        ' With an empty table, the mode is still switched, but nothing is drawn.
        If table.Rows.Count < 1 Then
            Exit Sub
        End If

        If menAnzgesZeit.Checked = True Then

            Blaetternall(100)
            txtabgelesen.Panels(5).Text = res.Read_ResX(language, 190) 'Übersicht über gesamten Lesezeitraum

        End If
    End Sub

    ''' <summary>
    ''' The month, week and day items show their view as the boxes cbanzeigemonat, cbanzegewoche
    ''' and cbanzeigetag do (leseDatei ticks the box and then clicks the item). Ticking a box that
    ''' is already ticked raises no CheckedChanged, so then its handler is called directly.
    ''' </summary>
    Private Sub menAnzMonat_Click(sender As Object, e As EventArgs) Handles menAnzMonat.Click
        If cbanzeigemonat.Checked Then
            cbanzeigemonat_CheckedChanged(sender, e)
        Else
            cbanzeigemonat.Checked = True
        End If
    End Sub

    Private Sub menAnzWoche_Click(sender As Object, e As EventArgs) Handles menAnzWoche.Click
        If cbanzegewoche.Checked Then
            cbanzegewoche_CheckedChanged(sender, e)
        Else
            cbanzegewoche.Checked = True
        End If
    End Sub

    Private Sub menAnzTag_Click(sender As Object, e As EventArgs) Handles menAnzTag.Click
        If cbanzeigetag.Checked Then
            cbanzeigetag_CheckedChanged(sender, e)
        Else
            cbanzeigetag.Checked = True
        End If
    End Sub

#End Region

End Class
