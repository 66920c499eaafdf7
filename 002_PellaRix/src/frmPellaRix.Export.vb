' Exports the rows of the form's shared DataTable table to the formats ticked in cbexcel, cbcsv
' and cbxml, in either a short layout (Nummer, Zeit, Ptot, Tmes) or a full layout with the
' computed columns. Table_datei_erstellen sets the tab-separated header zeilenString and then
' calls Table_datei_speichern. That method asks once for an .xls name, derives the .csv and .xml
' names from it, and calls csvschreiben and xml_write before it builds the Excel workbook. Excel
' is driven late-bound through CreateObject, which needs Option Strict Off, and it gets its data
' by pasting tab-separated text from the clipboard. All writers share the progress bar
' Wertefortschritt, which wraps around instead of tracking a real percentage.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.OleDb
Imports System.IO

Imports System.Xml

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

#Region "Verwendete Windows Forms:"



#End Region


    ''' <summary>
    ''' Export der Tabelle: 1 = nur Nummer, Zeit, Ptot, Tmes (nicht berechnet), 0 = alle Spalten.
    ''' zeilenString ist die Kopfzeile der Excel-Mappe, mit Tabs getrennt wie die Zeilen, die
    ''' Table_datei_speichern darunter setzt (Modus 0: Nummer, Zeit, Ptot, Tmes, Tmod, Umpp, Impp,
    ''' Pmpp, Pmppv). Der Fortschrittsbalken beginnt bei 0.
    ''' </summary>
    Sub Table_datei_erstellen(ByVal modus As Integer)
        ' The bar is reset to 0..100 before the writers step it; their loops wrap it back to 0
        ' after 99, so any number of rows fits.
        Me.Wertefortschritt.Minimum = 0
        Me.Wertefortschritt.Maximum = 100
        Me.Wertefortschritt.Value = 0
        Me.Wertefortschritt.Visible = True

        ' The header must be in zeilenString before Table_datei_speichern runs, because the Excel
        ' branch puts it in front of the pasted rows; modus 1 gives the four-column header and
        ' every other value gives the full nine-column one.
        If modus = 1 Then
            zeilenString = "Nr." & vbTab & res.Read_ResX(language, 252) & vbTab & "Ptot [W/m2]" & vbTab & "Tmes [C]" & vbNewLine
            Table_datei_speichern(True)
        Else
            zeilenString = "Nr." & vbTab & res.Read_ResX(language, 252) & vbTab & "Ptot [W/m2]" & vbTab & "Tmes [C]" & vbTab & "Tmod [C]" & vbTab & "Umpp [V]" & vbTab & "Impp [A]" & vbTab & "Pmpp [W]" & vbTab & "Pout [W]" & vbNewLine
            Table_datei_speichern(False)
        End If
    End Sub

    ''' <summary>
    ''' Asks for one target name and writes every ticked format with it; nurEundT selects the short
    ''' layout in all writers. Any exception thrown here or inside csvschreiben ends the export with
    ''' the resource 403 message, while xml_write reports its own errors.
    ''' </summary>
    Public Sub Table_datei_speichern(ByVal nurEundT As Boolean)
        Dim sb As New System.Text.StringBuilder

        Try

            Dim tempdatei As String
            Dim datei_csv As String
            Dim datei_xml As String

            With SaveTableDlg

                .Title = res.Read_ResX(language, 253)
                .InitialDirectory = .RestoreDirectory
                .RestoreDirectory = True
                .Filter = "Excel (*.xls)|*.xls|Alle Dateien(*.*)|*.*)"
                .CheckFileExists = False
                .CheckPathExists = True
                .AddExtension = True

                ' Cancelling ends the whole export before any file is written and hides the bar
                ' that Table_datei_erstellen showed.
                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    MsgBox(res.Read_ResX(language, 175))
                    Me.Wertefortschritt.Visible = False
                    Exit Sub

                Else

                    tempdatei = .FileName
                    ' The other names come from replacing the text xls in the chosen name, e.g.
                    ' C:\Daten\messung.xls gives C:\Daten\messung.csv and C:\Daten\messung.xml.
                    datei_csv = .FileName.Replace("xls", "csv")
                    datei_xml = .FileName.Replace("xls", "xml")

                End If

            End With


            ' CSV and XML are written before Excel, so an exception inside csvschreiben skips the
            ' XML and Excel output as well.
            If Me.cbcsv.Checked = True And nurEundT = True Then
                csvschreiben(datei_csv, True)
            ElseIf Me.cbcsv.Checked = True And nurEundT = False Then
                csvschreiben(datei_csv, False)
            End If

            If Me.cbxml.Checked = True And nurEundT = True Then
                xml_write(datei_xml, True)
            ElseIf Me.cbxml.Checked = True And nurEundT = False Then
                xml_write(datei_xml, False)
            End If


            Dim xls_app As Object
            Dim wkb_sheet As Object


            If cbexcel.Checked = True And nurEundT = True Then

                ' Late-bound Excel automation; Workbooks.Add supplies the workbook whose first
                ' sheet receives the pasted text.
                xls_app = CreateObject("Excel.Application")
                wkb_sheet = xls_app.Workbooks.Add()
                Me.Wertefortschritt.Value = Me.Wertefortschritt.Value + 1

                Dim oRow As DataRow = table.NewRow()

                For Each oRow In table.Rows
                    If Me.Wertefortschritt.Value = Me.Wertefortschritt.Maximum - 1 Then Me.Wertefortschritt.Value = 0 Else Me.Wertefortschritt.Value = Me.Wertefortschritt.Value + 1

                    ' Rows whose Nummer is 0, as a number or as the text "0", are left out of the
                    ' workbook only; csvschreiben and xml_write still write them.
                    If oRow("Nummer").Equals("0") Or oRow("Nummer") = 0 Then
                    Else
                        ' A tab between fields and a newline after each row make the paste at A1
                        ' fill one cell per value and one sheet row per table row; CDate turns
                        ' Zeit into a Date before it is joined as text.
                        sb.Append(oRow("Nummer") & vbTab & CDate(oRow("Zeit")) & vbTab & oRow("Ptot") & vbTab & oRow("Tmes") & vbNewLine)
                    End If
                Next

                Dim tmptmptmp As String = zeilenString & sb.ToString

                ' The clipboard carries the data into Excel, so the header and the rows must be on
                ' it before Paste is called.
                Clipboard.SetDataObject(tmptmptmp)
                wkb_sheet.Worksheets(1).Range("A1").Select()

                wkb_sheet.Worksheets(1).Paste()
                wkb_sheet.SaveAs(tempdatei)
                Me.Wertefortschritt.Value = Me.Wertefortschritt.Value + 1

                ' Both references are cleared and Quit is called first, because the collection
                ' below can only release COM objects that nothing still points to.
                wkb_sheet = Nothing

                xls_app.Quit()
                xls_app = Nothing

                ' mark the Garbage Collector to kick in here, avoiding the Excel.EXE to still show up in the task manager
                GC.Collect()


                ' Replaces the exported text on the clipboard with an empty object, so the table
                ' does not stay there after the export.
                Clipboard.SetDataObject(New DataObject)

                Me.Wertefortschritt.Visible = False

            ElseIf cbexcel.Checked = True And nurEundT = False Then

                ' Same steps as the short branch, with five more columns per row to match the
                ' nine-column header.
                xls_app = CreateObject("Excel.Application")
                wkb_sheet = xls_app.Workbooks.Add()
                Me.Wertefortschritt.Value = Me.Wertefortschritt.Value + 1

                Dim oRow_08012008 As DataRow = table.NewRow()

                For Each oRow_08012008 In table.Rows
                    If Me.Wertefortschritt.Value = Me.Wertefortschritt.Maximum - 1 Then Me.Wertefortschritt.Value = 0 Else Me.Wertefortschritt.Value = Me.Wertefortschritt.Value + 1

                    If oRow_08012008("Nummer").Equals("0") Or oRow_08012008("Nummer") = 0 Then
                    Else
                        ' Pmppv fills the column headed Pout [W].
                        sb.Append(oRow_08012008("Nummer") & vbTab & CDate(oRow_08012008("Zeit")) & vbTab & oRow_08012008("Ptot") & vbTab & oRow_08012008("Tmes") & vbTab & oRow_08012008("Tmod") & vbTab & oRow_08012008("Umpp") & vbTab & oRow_08012008("Impp") & vbTab & oRow_08012008("Pmpp") & vbTab & oRow_08012008("Pmppv") & vbNewLine)
                    End If
                Next

                Dim tmptmptmp As String = zeilenString & sb.ToString

                Clipboard.SetDataObject(tmptmptmp)
                wkb_sheet.Worksheets(1).Range("A1").Select()

                wkb_sheet.Worksheets(1).Paste()
                wkb_sheet.SaveAs(tempdatei)
                Me.Wertefortschritt.Value = Me.Wertefortschritt.Value + 1

                wkb_sheet = Nothing

                xls_app.Quit()
                xls_app = Nothing

                ' mark the Garbage Collector to kick in here, avoiding the Excel.EXE to still show up in the task manager
                GC.Collect()


                Clipboard.SetDataObject(New DataObject)

                Me.Wertefortschritt.Visible = False

            End If


            ' This check runs only after the dialog, so with nothing ticked the user still picks a
            ' file name before being told that no format was chosen.
            If Me.cbexcel.Checked = False And Me.cbcsv.Checked = False And Me.cbxml.Checked = False Then
                MessageBox.Show("Kein Exportformat gewählt")
                Exit Sub

            End If

        Catch ex As Exception
            Dim antwort As DialogResult = MessageBox.Show(res.Read_ResX(language, 403), "Speichern nicht möglich!", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try

    End Sub


    ''' <summary>
    ''' Writes the rows as Daten elements under one Sicherung root, with every value as an
    ''' attribute, in UTF-8 with four-space indentation. Unlike the Excel export it keeps rows with
    ''' Nummer 0, and its full layout adds Eta, Ftmes and Ftmod, which the CSV and Excel exports do
    ''' not carry.
    ''' </summary>
    Public Sub xml_write(ByVal dateiname As String, ByVal EuT As Boolean)
        Dim utf8Encoding As New Text.UTF8Encoding

        ' The writer opens or overwrites the file before the Try, so a bad path throws to
        ' Table_datei_speichern, which shows its own message.
        Dim myXmlTextWriter As New XmlTextWriter(dateiname, utf8Encoding)


        Try


            If EuT = True Then
                With myXmlTextWriter

                    .Formatting = Xml.Formatting.Indented
                    .Indentation = 4

                    .WriteStartDocument()
                    .WriteStartElement("Sicherung")

                End With

                Dim oRow As DataRow = table.NewRow()

                For Each oRow In table.Rows
                    With myXmlTextWriter

                        .WriteStartElement("Daten")

                        ' WriteAttributeString takes strings; with Option Strict Off each column
                        ' value is converted implicitly, so a DBNull cell makes the conversion
                        ' throw and the message box below reports it.
                        .WriteAttributeString("Nummer", oRow("Nummer"))
                        .WriteAttributeString("Zeit", oRow("Zeit"))
                        .WriteAttributeString("Ptot", oRow("Ptot"))
                        .WriteAttributeString("Tmes", oRow("Tmes"))

                        .WriteEndElement()
                    End With

                Next

                With myXmlTextWriter
                    ' Close also ends the still-open Sicherung element and the document, so the
                    ' root needs no matching WriteEndElement.
                    .Close()
                End With

            Else

                With myXmlTextWriter

                    .Formatting = Xml.Formatting.Indented
                    .Indentation = 4

                    .WriteStartDocument()
                    .WriteStartElement("Sicherung")

                End With


                Dim oRow_07012008 As DataRow = table.NewRow()

                For Each oRow_07012008 In table.Rows
                    With myXmlTextWriter

                        .WriteStartElement("Daten")

                        .WriteAttributeString("Nummer", oRow_07012008("Nummer"))
                        .WriteAttributeString("Zeit", oRow_07012008("Zeit"))
                        .WriteAttributeString("Ptot", oRow_07012008("Ptot"))
                        .WriteAttributeString("Tmes", oRow_07012008("Tmes"))
                        .WriteAttributeString("Tmod", oRow_07012008("Tmod"))
                        .WriteAttributeString("Pmpp", oRow_07012008("Pmpp"))
                        .WriteAttributeString("Umpp", oRow_07012008("Umpp"))
                        .WriteAttributeString("Impp", oRow_07012008("Impp"))
                        .WriteAttributeString("Eta", oRow_07012008("Eta"))
                        .WriteAttributeString("Pmppv", oRow_07012008("Pmppv"))
                        .WriteAttributeString("Ftmes", oRow_07012008("Ftmes"))
                        .WriteAttributeString("Ftmod", oRow_07012008("Ftmod"))


                        .WriteEndElement()
                    End With

                Next


                With myXmlTextWriter
                    .Close()
                End With

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes a semicolon-separated file. It starts with a block of settings lines: the module and
    ''' inverter names when boolSolarmodulgewählt is set, otherwise peak power and voltage, then the
    ''' set-up and quality texts and the start time and date. A column header follows, then one line
    ''' per table row. It uses the shared fields sw and csvstring, and a write error is caught by
    ''' Table_datei_speichern.
    ''' </summary>
    Public Sub csvschreiben(ByVal dateiname As String, ByVal EuT As Boolean)


        If EuT = True Then

            sw = New StreamWriter(dateiname)
            Me.Wertefortschritt.Visible = True

            csvstring = res.Read_ResX(language, 251) & vbNewLine & vbNewLine

            If boolSolarmodulgewählt = True Then
                csvstring = csvstring & "gewähltes Modul" & ";" & modulname & vbNewLine
                csvstring = csvstring & "gewählter Inverter" & ";" & strInvNAme & vbNewLine
            Else
                csvstring = csvstring & res.Read_ResX(language, 72) & ";" & intPpeak & vbNewLine
                csvstring = csvstring & res.Read_ResX(language, 104) & ";" & intUpeak & vbNewLine
            End If
            csvstring = csvstring & res.Read_ResX(language, 111) & ";" & strAufstellung & vbNewLine
            csvstring = csvstring & res.Read_ResX(language, 118) & ";" & strqualitaet & vbNewLine & vbNewLine
            ' ToShortTimeString and ToShortDateString follow the current culture, so the start
            ' stamp looks different on different systems.
            csvstring = csvstring & res.Read_ResX(language, 201) & ";" & startZeit.ToShortTimeString & ";" & startZeit.ToShortDateString & vbNewLine & vbNewLine & vbNewLine & vbNewLine

            csvstring = csvstring + res.Read_ResX(language, 206)

            csvstring = csvstring + vbNewLine & vbNewLine
            csvstring = csvstring & "Nr." & ";" & res.Read_ResX(language, 252) & ";" & "Ptot [W/m2]" & ";" & "Tmes [C]" & vbNewLine

            sw.Write(csvstring)

            Dim oRow As DataRow = table.NewRow()

            For Each oRow In table.Rows
                If Me.Wertefortschritt.Value = Me.Wertefortschritt.Maximum - 1 Then Me.Wertefortschritt.Value = 0 Else Me.Wertefortschritt.Value = Me.Wertefortschritt.Value + 1
                ' Short-layout rows end with a semicolon after Tmes, while full-layout rows end
                ' with the last value.
                csvstring = oRow("Nummer") & ";" & oRow("Zeit") & ";" & oRow("Ptot") & ";" & oRow("Tmes") & ";"

                ' For language "gb", every period in the finished line becomes a comma, in the
                ' numbers and in the Zeit text alike, e.g. 3;…;812.4;25.1; becomes
                ' 3;…;812,4;25,1;.
                If language.Equals("gb") Then
                    csvstring = csvstring.Replace(".", ",")
                End If

                sw.WriteLine(csvstring)
            Next

            ' Closing sw flushes and releases the file before the XML and Excel writers run.
            sw.Close()
            Me.Wertefortschritt.Visible = False

        Else

            sw = New StreamWriter(dateiname)
            Me.Wertefortschritt.Visible = True

            csvstring = res.Read_ResX(language, 251) & vbNewLine & vbNewLine

            If boolSolarmodulgewählt = True Then
                csvstring = csvstring & "gewähltes Modul" & ";" & modulname & vbNewLine
                csvstring = csvstring & "gewählter Inverter" & ";" & strInvNAme & vbNewLine
            Else
                csvstring = csvstring & res.Read_ResX(language, 72) & ";" & intPpeak & vbNewLine
                csvstring = csvstring & res.Read_ResX(language, 104) & ";" & intUpeak & vbNewLine
            End If
            csvstring = csvstring & res.Read_ResX(language, 111) & ";" & strAufstellung & vbNewLine
            csvstring = csvstring & res.Read_ResX(language, 118) & ";" & strqualitaet & vbNewLine & vbNewLine
            csvstring = csvstring & res.Read_ResX(language, 201) & ";" & startZeit.ToShortTimeString & ";" & startZeit.ToShortDateString & vbNewLine & vbNewLine & vbNewLine & vbNewLine


            csvstring = csvstring + res.Read_ResX(language, 206)


            csvstring = csvstring + vbNewLine & vbNewLine
            csvstring = csvstring & "Nr." & ";" & res.Read_ResX(language, 252) & ";" & "Ptot [W/m2]" & ";" & "Tmes [C]" & ";" & "Tmod [C]" & ";" & "Umpp [V]" & ";" & "Impp [A]" & ";" & "Pmpp [W]" & ";" & "Pout [W]" & vbNewLine

            sw.Write(csvstring)

            Dim oRow_qq As DataRow = table.NewRow()

            For Each oRow_qq In table.Rows
                If Me.Wertefortschritt.Value = Me.Wertefortschritt.Maximum - 1 Then Me.Wertefortschritt.Value = 0 Else Me.Wertefortschritt.Value = Me.Wertefortschritt.Value + 1
                ' Pmppv goes under the Pout [W] header, as in the Excel export.
                csvstring = oRow_qq("Nummer") & ";" & oRow_qq("Zeit") & ";" & oRow_qq("Ptot") & ";" & oRow_qq("Tmes") & ";" & oRow_qq("Tmod") & ";" & oRow_qq("Umpp") & ";" & oRow_qq("Impp") & ";" & oRow_qq("Pmpp") & ";" & oRow_qq("Pmppv")

                If language.Equals("gb") Then
                    csvstring = csvstring.Replace(".", ",")
                End If

                sw.WriteLine(csvstring)
            Next

            sw.Close()
            Me.Wertefortschritt.Visible = False
        End If


    End Sub

    ''' <summary>
    ''' Only forwards to Diagramm.
    ''' </summary>
    Public Sub erstelleDiagramm()

        Diagramm()

    End Sub

End Class
