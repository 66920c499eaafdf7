' Lets the user move the start date and time of a data file and recompute its end timestamp.
' Button2 picks the file. btnübernehmen then validates the hour and minute and calls zeitändern,
' which loads every line into the dtgelese table and patches the date and time header lines. It
' then calls schreibe to write the table back, either over the chosen file or to a new name.
' dterstellen must run first, on Load, because zeitändern and schreibe both use the table it
' creates, and on success the file can be handed to frmPellaRix for reloading.
Imports System.Text.RegularExpressions
Imports System.IO

Public Class frmstartdatum
    Dim dateiname, datändern As String
    Dim startzeit, startdatum, enddatum, endzeit, zeit As Date
    Dim h As Integer
    ''' <summary>
    ''' One row per file line: Nummer is the zero-based line index and Text the line content;
    ''' zeitändern fills it and schreibe writes it out.
    ''' </summary>
    Dim dtgelese As DataTable
    Dim min As Integer
    Dim bool As Boolean
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnübernehmen.Click

        Try
            ' The picker value is turned into a string and its first 10 characters are taken as
            ' the date part; converting that back drops the time of day so the typed hour and
            ' minute can be appended.
            datändern = DateTimePicker1.Value
            startdatum = datändern.Substring(0, 10)
            datändern = CDate(datändern.Substring(0, 10))

            ' Non-numeric or empty text makes this conversion throw, which the Catch below reports
            ' with the same message as an out-of-range value.
            h = txth.Text

            ' Hours from 24 upward are rejected and the box is marked red; minutes are checked
            ' only once the hour passes.
            If h >= 24 Then
                txth.BackColor = Color.Red
                MessageBox.Show(res.Read_ResX(language, 380))
            Else
                min = txtmin.Text
                If min >= 60 Then
                    txtmin.BackColor = Color.Red
                    MessageBox.Show(res.Read_ResX(language, 380))
                Else
                    ' Example: h=7 and min=5 give "7:5", which converts to a time of 07:05; the
                    ' next step joins it with the picked date.
                    zeit = CStr(h) + ":" + CStr(min)

                    datändern = CDate(datändern + " " + CStr(zeit))

                    ' This reads dateiname, the file picked via Button2, so when overwrite is
                    ' chosen that same path is rewritten later.
                    zeitändern()

                    ' One of the two boxes must be checked; at this point the file has been read
                    ' and patched in memory, but nothing has been saved.
                    If cbneueDatei.Checked = False And cbüberschreiben.Checked = False Then
                        cbneueDatei.BackColor = Color.Red
                        cbüberschreiben.BackColor = Color.Red
                        MessageBox.Show(res.Read_ResX(language, 377), "", MessageBoxButtons.OK)
                        Exit Sub
                    Else
                        ' A new file gets the dialog name with .sld appended; otherwise dateiname
                        ' keeps the path that zeitändern loaded.
                        If cbneueDatei.Checked = True Then
                            If SaveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

                            dateiname = SaveFileDialog1.FileName
                            dateiname = dateiname + ".sld"
                        End If

                        bool = schreibe()
                        If bool = True Then

                            Dim result As DialogResult = MessageBox.Show(res.Read_ResX(language, 378), res.Read_ResX(language, 379), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                            If result = DialogResult.Yes Then

                                frmPellaRix.BringToFront()
                                ' Close does not end this handler. The With block below still runs
                                ' and hands the written file to frmPellaRix for loading.
                                Me.Close()

                                With frmPellaRix
                                    .DatenZuruecksetzen()
                                    .strDateiname = dateiname
                                    .tmrStartLaden.Enabled = True
                                    .lblStatus_Anzeige.Text = res.Read_ResX(language, 164)
                                    .lblStatus_Anzeige.ForeColor = Color.Red

                                    .buttonKickOff()
                                    .buttonKickOn()

                                    .Enabled = True
                                End With

                            Else
                                Me.Close()

                            End If
                        End If
                    End If
                End If
            End If

        Catch p As Exception
            MessageBox.Show(res.Read_ResX(language, 380))
        End Try


    End Sub

    ''' <summary>
    ''' Loads the chosen file into dtgelese, reads the sampling interval, derives the end timestamp
    ''' from the number of value lines and rewrites the start and end header lines in the table;
    ''' nothing is written to disk here.
    ''' </summary>
    Sub zeitändern()
        Dim intervall As Integer
        Dim zusatzadzklm As Integer = 0
        Dim endeklm As Double = 0

        dtgelese.Rows.Clear()

        Dim stream As New StreamReader(dateiname)
        Dim line As String
        Dim linezeilen As DataRow

        Do
            linezeilen = dtgelese.NewRow
            line = stream.ReadLine

            ' The digits start at index 10, after the keyword and one separator character; an
            ' 11-character line holds a one-digit interval such as 6, and longer lines a two-digit
            ' one such as 60.
            If line.StartsWith("Intervall") Then
                If line.Length() = 11 Then
                    intervall = line.Substring(10, 1)
                Else
                    intervall = line.Substring(10, 2)
                End If
            End If


            linezeilen("Text") = line
            ' endeklm is the row index while reading and ends up as the total line count.
            linezeilen("Nummer") = endeklm
            dtgelese.Rows.Add(linezeilen)

            endeklm = endeklm + 1
        Loop While Not stream.EndOfStream
        stream.Close()

        ' The first 24 lines are treated as header, so a 34-line file yields 10 values.
        endeklm = endeklm - 24

        enddatum = EndDatumermitteln(CDate(datändern), intervall, CInt(endeklm))

        endzeit = CStr(enddatum.Hour) + ":" + CStr(enddatum.Minute)

        ' The end value is split into a time string and a date at midnight so each can go into its
        ' own header line.
        enddatum = CDate(enddatum.Day & "." & enddatum.Month & "." & enddatum.Year)

        Dim zeilen As DataRow = dtgelese.NewRow

        For Each zeilen In dtgelese.Rows
            'Startdetails In DataTable ändern
            If zeilen("Text").startswith("Datum") And zeilen("Nummer") = 8 Then
                zeilen("Text") = "Datum" + vbTab + CStr(startdatum)
            End If
            If zeilen("Text").startswith("Zeit") And zeilen("Nummer") = 9 Then
                zeilen("Text") = "Zeit" + vbTab + CStr(zeit)
            End If
            'Enddetails In DataTable ändern
            If zeilen("Text").startswith("Datum") And zeilen("Nummer") = 12 Then
                zeilen("Text") = "Datum" + vbTab + CStr(enddatum)
            End If
            If zeilen("Text").startswith("Zeit") And zeilen("Nummer") = 13 Then
                zeilen("Text") = "Zeit" + vbTab + CStr(endzeit)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds one interval step per value to the start: 6, 60 and 1 mean minutes, while 10 means 10
    ''' seconds. Example: start 08:00, interval 6 and 10 values give 09:00. Any other interval falls
    ''' through and returns the default Date.
    ''' </summary>
    Public Function EndDatumermitteln(ByVal ende As Date, ByVal intervall As Integer, ByVal valuecount As Integer) As Date
        Dim counter As Integer = 0
        If intervall = 6 Then

            ' The loop body runs before the test, so at least one step is always added.
            Do
                ende = DateAdd(DateInterval.Minute, 6, ende)
                counter = counter + 1

            Loop While Not valuecount = counter

            Return ende

        ElseIf intervall = 60 Then

            Do
                ende = DateAdd(DateInterval.Minute, 60, ende)
                counter = counter + 1

            Loop While Not valuecount = counter

            Return ende

        ElseIf intervall = 1 Then

            Do
                ende = DateAdd(DateInterval.Minute, 1, ende)
                counter = counter + 1

            Loop While Not valuecount = counter
            Return ende
        ElseIf intervall = 10 Then
            Do
                ende = DateAdd(DateInterval.Second, 10, ende)
                counter = counter + 1
            Loop While Not valuecount = counter
            Return ende
        Else
        End If
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        OpenFileDialog1.ShowDialog()
        ' The chosen path is kept in dateiname, which zeitändern reads and schreibe may overwrite.
        dateiname = OpenFileDialog1.FileName
        TextBox1.Text = dateiname
    End Sub

    ''' <summary>
    ''' Builds the two-column table; Load calls it because zeitändern clears and fills the table and
    ''' schreibe reads it.
    ''' </summary>
    Public Sub dterstellen()
        dtgelese = New DataTable

        Dim spalt As DataColumn
        Dim zeile As DataColumn

        spalt = New DataColumn("Nummer", GetType(Integer))
        zeile = New DataColumn("Text", GetType(String))

        dtgelese.Columns.Add(spalt)
        dtgelese.Columns.Add(zeile)
    End Sub

    Private Sub startdatum_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call dterstellen()
        Me.Text = res.Read_ResX(language, 374)
        Me.Label3.Text = res.Read_ResX(language, 375)
        Me.Label2.Text = res.Read_ResX(language, 383)
        Me.Label6.Text = res.Read_ResX(language, 384)
        Me.cbneueDatei.Text = res.Read_ResX(language, 386)
        Me.cbüberschreiben.Text = res.Read_ResX(language, 385)
        Me.Button2.Text = res.Read_ResX(language, 356)
        Me.btnübernehmen.Text = res.Read_ResX(language, 302)
        Me.btnbeenden.Text = res.Read_ResX(language, 286)
    End Sub

    ''' <summary>
    ''' Writes each row's Text as one line to dateiname in table order, replacing any existing
    ''' content; if opening or writing fails, it shows an error and returns False.
    ''' </summary>
    Public Function schreibe() As Boolean
        Try
            Dim stream As New StreamWriter(dateiname)
            Dim linezeilen As DataRow = dtgelese.NewRow

            For Each linezeilen In dtgelese.Rows
                stream.WriteLine(linezeilen("Text"))
            Next

            stream.Close()

            Return True

        Catch p As Exception
            MessageBox.Show(res.Read_ResX(language, 381))
            Return False

        End Try

    End Function

    Private Sub btnbeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbeenden.Click

        Me.Close()

    End Sub

    Private Sub txth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txth.TextChanged
        Dim tbsender As TextBox
        tbsender = sender

        Dim pattern As String
        ' The negated class lets digits, commas and the literal characters ( ) | ^ through; any
        ' run of other characters matches.
        pattern = "[^(0-9)|^,]+"
        Dim m As Match
        If tbsender.TextLength > 0 Then
            m = Regex.Match(tbsender.Text, pattern)

            If m.Success Then
                MsgBox(res.Read_ResX(language, 382) + """" + m.Value + """")

                ' Only the first offending run is removed; assigning Text raises TextChanged
                ' again, so any further runs are caught on that rerun. The caret is placed where
                ' the run was.
                Dim pos As Integer = tbsender.Text.IndexOf(m.Value)
                tbsender.Text = tbsender.Text.Remove(pos, m.Length)
                txth.Select(pos, 0)
                txth.ScrollToCaret()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same filtering as txth_TextChanged to the minute box.
    ''' </summary>
    Private Sub txtmin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtmin.TextChanged
        Dim tbsender As TextBox
        tbsender = sender

        Dim pattern As String
        pattern = "[^(0-9)|^,]+"
        Dim m As Match
        If tbsender.TextLength > 0 Then
            m = Regex.Match(tbsender.Text, pattern)

            If m.Success Then
                MsgBox(res.Read_ResX(language, 382) + """" + m.Value + """")

                Dim pos As Integer = tbsender.Text.IndexOf(m.Value)
                tbsender.Text = tbsender.Text.Remove(pos, m.Length)
                txtmin.Select(pos, 0)
                txtmin.ScrollToCaret()
            End If
        End If
    End Sub

End Class
