Imports System.IO
Public Class frmdateinanhängen
    ''' <summary>
    ''' Set by the two browse buttons and opened by lese1 in this order: file 1 first, then file 2.
    ''' </summary>
    Dim dateiname1 As String
    Dim dateiname2 As String
    Dim ende As Date
    ''' <summary>
    ''' Holds every line of both files. Nummer is the zero-based line index, counted on from file 1
    ''' into file 2, so with a 100-line file 1 the first line of file 2 is Nummer 100.
    ''' </summary>
    Dim dtdateien As DataTable
    ''' <summary>
    ''' Receives the output lines built by entfernen and written by schreiben.
    ''' </summary>
    Dim dtneu As DataTable
    Dim endzeit As String
    Dim enddatum As String
    Dim sr1 As StreamReader
    Dim sr2 As StreamReader
    Dim sw As StreamWriter
    Private Sub btndurch1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndurch1.Click
        With OpenFileDialog1

            .Title = res.Read_ResX(language, 537) & " file1"

            .Filter = "SLD-Dateien (*.sld)|*.sld|All files(*.*)|*.*"

            ' The dialog result is not checked, so the file name is taken as it stands after the
            ' dialog closes.
            .ShowDialog()

            dateiname1 = .FileName
            txtdat1.Text = dateiname1
        End With

    End Sub

    Private Sub btndurch2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndurch2.Click
        With OpenFileDialog2

            .Title = res.Read_ResX(language, 537) & " file2"

            .Filter = "SLD-Dateien (*.sld)|*.sld|All files(*.*)|*.*"

            .ShowDialog()

            dateiname2 = .FileName
            txtdat2.Text = dateiname2
            MessageBox.Show(dateiname2)
        End With
    End Sub

    Private Sub btnverbinden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnverbinden.Click
        ' If building the tables or reading either file fails, the click ends here without running
        ' auswerten.
        Try
            dterstellen()
            lese1()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return
        End Try
        auswerten()
    End Sub
    Public Sub dterstellen()
        dtdateien = New DataTable

        Dim nummer As New DataColumn("Nummer", GetType(Integer))
        Dim zeile As New DataColumn("zeile", GetType(String))

        dtdateien.Columns.Add(nummer)
        dtdateien.Columns.Add(zeile)

        dtneu = New DataTable

        Dim zeileneu As New DataColumn("Zeileneu", GetType(String))
        dtneu.Columns.Add(zeileneu)
    End Sub

    Public Sub lese1()
        Dim zeile As String = " "
        Dim i As Integer = 0
        sr1 = New StreamReader(dateiname1)
        Do
            ' Do...Loop Until reads one line before it tests EndOfStream, so every file adds at
            ' least one row.
            Dim dr As DataRow = dtdateien.NewRow
            zeile = sr1.ReadLine
            dr("Nummer") = i
            dr("zeile") = zeile
            dtdateien.Rows.Add(dr)
            i = i + 1
        Loop Until sr1.EndOfStream = True
        sr1.Close()

        sr2 = New StreamReader(dateiname2)
        ' i is not reset, so the numbering of file 2 continues where file 1 ended.
        zeile = " "
        Do
            Dim dra As DataRow = dtdateien.NewRow
            zeile = sr2.ReadLine
            dra("Nummer") = i
            dra("zeile") = zeile
            i = i + 1
            dtdateien.Rows.Add(dra)
        Loop Until sr2.EndOfStream = True
        sr2.Close()

    End Sub
    Public Sub auswerten()
        Dim dr As DataRow = dtdateien.NewRow
        Dim i As Integer = 0
        Try
            Dim vbeingabe1, vbeingabe2 As Boolean
            Dim count As Integer = 0
            Dim startdatum As String
            Dim startzeit As String
            Dim mac1 As String
            Dim mac2 As String
            Dim intervall1 As String
            Dim intervall2 As String
            Dim zwerg As Integer
            ' Each test matches on both the line number and the line's prefix. The column is
            ' declared "zeile" but looked up as "Zeile", which the DataTable resolves without
            ' regard to case. For rows above 15 the last matching line wins, so mac2 and
            ' intervall2 come from file 2 whenever it has such a line.
            For Each dr In dtdateien.Rows
                If dr("Nummer") = 2 And dr("Zeile").Startswith("Ger") Then
                    mac1 = dr("Zeile")
                End If
                If dr("Nummer") = 8 And dr("Zeile").Startswith("Datum") Then
                    startdatum = dr("Zeile")
                End If
                If dr("Nummer") = 9 And dr("Zeile").Startswith("Zeit") Then
                    startzeit = dr("Zeile")
                End If
                If dr("Nummer") = 15 And dr("Zeile").Startswith("Intervall") Then
                    intervall1 = dr("Zeile")
                    ' With "Intervall<tab>60", the text after the tab, "60", is converted
                    ' implicitly to the Integer 60.
                    zwerg = intervall1.Substring(intervall1.IndexOf(vbTab) + 1)
                End If
                If dr("Nummer") > 15 And dr("Zeile").Startswith("Ger") Then
                    mac2 = dr("Zeile")
                End If
                If dr("Nummer") > 15 And dr("Zeile").Startswith("Intervall") Then
                    intervall2 = dr("Zeile")
                End If
            Next
            Dim frmMV As New frmPellaRix
            ' Takes six characters starting at position 13. A missing line or one too short
            ' throws, and the Catch below reports it.
            Dim tempmac1 As String = mac1.Substring(13, 6)
            mac1 = tempmac1
            vbeingabe1 = frmMV.codefrage(mac1)
            Dim tempmac2 As String = mac2.Substring(13, 6)
            mac2 = tempmac2
            vbeingabe2 = frmMV.codefrage(mac2)
            count = dtdateien.Rows.Count
            count = count - 48
            ' Compares the whole interval lines, label included, so any difference in their text
            ' stops the join.
            If intervall1.Equals(intervall2) = True Then
                ' The implicit String-to-Date conversion uses the current culture. Start is the
                ' date and the time after the tabs of file 1's rows 8 and 9.
                Dim startd As Date = startdatum.Substring(startdatum.IndexOf(vbTab) + 1) & " " & startzeit.Substring(startzeit.IndexOf(vbTab) + 1)
                ende = frmstartdatum.EndDatumermitteln(startd, zwerg, count)
                ' The date is written dd.MM.yyyy, as the reader of the end date (leseDatei) takes
                ' day and month from fixed places. The time parts are not zero-padded, so 9 hours
                ' 5 minutes becomes "9:5".
                enddatum = Format(ende, "dd.MM.yyyy")
                endzeit = ende.Hour & ":" & ende.Minute
                entfernen()
            Else
                MessageBox.Show("Intervall unterschiedlich!!!")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub btnzu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnzu.Click
        Me.Close()
    End Sub
    Public Sub entfernen()
        ' Rows 12 and 13 of file 1 get the new date and time. Every line numbered above 23 that
        ' starts with one of the listed header words, or is empty, gets no output row, and all
        ' other lines are copied unchanged. Since numbering runs on across both files, this drops
        ' the header lines of file 2 and any such lines later in file 1.
        Dim dr As DataRow = dtdateien.NewRow
        For Each dr In dtdateien.Rows
            Dim drneu As DataRow = dtneu.NewRow
            If dr("Nummer") > 23 And dr("Zeile").startswith("SLM") Then
            ElseIf dr("Nummer") = 12 And dr("Zeile").startswith("Datum") Then
                drneu("Zeileneu") = "Datum" & vbTab & enddatum
                dtneu.Rows.Add(drneu)
            ElseIf dr("Nummer") = 13 And dr("Zeile").startswith("Zeit") Then
                drneu("Zeileneu") = "Zeit" & vbTab & endzeit
                dtneu.Rows.Add(drneu)
            ElseIf dr("Nummer") > 23 And dr("Zeile").startswith("Version") Then
            ElseIf dr("Nummer") > 23 And dr("Zeile").startswith("Ger") Then
            ElseIf dr("Nummer") > 23 And dr("Zeile").startswith("Start") Then
            ElseIf dr("Nummer") > 23 And dr("Zeile").startswith("Datum") Then
            ElseIf dr("Nummer") > 23 And dr("Zeile").startswith("Zeit") Then
            ElseIf dr("Nummer") > 23 And dr("Zeile").startswith("Ende") Then
            ElseIf dr("Nummer") > 23 And dr("Zeile").startswith("Intervall") Then
            ElseIf dr("Nummer") > 23 And dr("Zeile").startswith("Titel") Then
            ElseIf dr("Nummer") > 23 And dr("Zeile").startswith("Formel") Then
            ElseIf dr("Nummer") > 23 And dr("Zeile").startswith("Einheit") Then
            ElseIf dr("Nummer") > 23 And dr("Zeile").startswith("Mittel") Then
            ElseIf dr("Nummer") > 23 And dr("Zeile").startswith("Mess") Then
            ElseIf dr("Nummer") > 23 And dr("Zeile") = "" Then
            Else
                drneu("Zeileneu") = dr("Zeile")
                dtneu.Rows.Add(drneu)
            End If
        Next

        ' The form closes whether or not writing succeeded.
        If schreiben() = True Then
            Me.Close()
        Else
            MessageBox.Show("Fehler beim Schreiben")
            Me.Close()
        End If
    End Sub

    Private Sub btntest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Public Function schreiben() As Boolean
        ' A cancelled save counts as success, so entfernen closes the form without writing
        ' anything.
        If SaveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return True
        Dim dr As DataRow
        Dim dateiname As String = SaveFileDialog1.FileName
        ' ".sld" is always appended to the chosen name (also for loading it below).
        Dim sw As New StreamWriter(dateiname & ".sld")
        dr = dtneu.NewRow
        ' Lines are written in table order, which is the order entfernen added them.
        For Each dr In dtneu.Rows

            sw.WriteLine(dr("Zeileneu"))
        Next
        sw.Close()

        Dim lade As DialogResult = MessageBox.Show("Möchten Sie die erstellte Datei in PellaRix laden?", "Laden?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If lade = Windows.Forms.DialogResult.Yes Then
            ' Uses the default instance of frmPellaRix, unlike the new instance made in auswerten.
            ' The open main form is therefore reset, given the new file name, and its start timer
            ' is enabled to load that file.
            With frmPellaRix
                .DatenZuruecksetzen()
                .strDateiname = dateiname & ".sld"
                .tmrStartLaden.Enabled = True
                .lblStatus_Anzeige.Text = res.Read_ResX(language, 164)
                .lblStatus_Anzeige.ForeColor = Color.Red

                ' The buttons are switched off and then on again before the main form is enabled.
                .buttonKickOff()

                .buttonKickOn()

                '--Buttons freigeben
                .Enabled = True
            End With
            Return True
        Else
            ' Closes this form directly; entfernen then calls Close once more after the True
            ' result.
            Me.Close()
            ' Loading was declined; the file has already been written.
            Return True
        End If

    End Function

    Private Sub frmdateinanhängen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
