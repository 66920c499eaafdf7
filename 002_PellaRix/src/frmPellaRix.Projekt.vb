Imports System.IO

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Projekt (.prj) speichern. Die erste Zeile hat die Felder durch ";" getrennt, so wie
    ''' Vergleich1prjladen sie liest: 0 Messdatei, 1 bis 5 Verlust 1, 2, 4, 5, 6, 6 Modulname,
    ''' 7 Invertername, 8 Anzahl Strings, 9 Module je String, 10 Art der Kennlinie (B
    ''' benutzerdefiniert, 0, 1, 2 die Vorgaben, leer ohne Kennlinie), 11 Q, 12 Max, 13 Min. Dahinter
    ''' stehen die Felder, die Projekt_erstellen beim Öffnen dazu liest: 14 Modulanzahl,
    ''' 15 frei ("!"), 16 Aufstellung (1 frei, 2 3 cm, 3 isoliert), 17 Inverterkennlinie (1 an, 2 aus),
    ''' 18 die Datei der Inverterkennlinie. Eine zweite Zeile trägt dieselbe Auswertung im Aufbau von
    ''' Vergleich2prjladen.
    ''' Zahlen in der Schreibweise der eingestellten Kultur, wie CDbl sie zurückliest.
    ''' Ohne Projektnamen wird er mit SaveProjekt erfragt.
    ''' </summary>
    Sub ProjektSpeichern()
        If dateiProjekt Is Nothing OrElse dateiProjekt = "" Then
            With SaveProjekt
                .Title = res.Read_ResX(language, 66)
                .InitialDirectory = speicherort
                .RestoreDirectory = True
                .Filter = "Projektdaten (*.prj)|*.prj|Alle Dateien(*.*)|*.*"
                .DefaultExt = "prj"
                .AddExtension = True

                If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                    MsgBox(res.Read_ResX(language, 177))
                    Exit Sub
                Else
                    dateiProjekt = .FileName
                End If
            End With
        End If

        ' Kennlinie aus strdyneta: "B;Q;Max;Min;Mn;Sn" oder "0;Mn;Sn" (1, 2); Q, Max und Min einer
        ' Vorgabe sind die Startwerte der Regler in eta_frm.
        Dim kennlinie As String = ""
        Dim q As String = "25"
        Dim max As String = "100"
        Dim min As String = "0"
        If strdyneta IsNot Nothing AndAlso strdyneta <> "" Then
            Dim strEtaarray() As String = strdyneta.Split(";"c)
            kennlinie = strEtaarray(0)
            If kennlinie = "B" Then
                q = strEtaarray(1)
                max = strEtaarray(2)
                min = strEtaarray(3)
            End If
        End If
        Dim strings As Integer = intAnzString
        Dim moduleJeString As Integer = intAnzModulString
        If strings < 1 Then strings = 1
        If moduleJeString < 1 Then moduleJeString = 1

        Dim aufstellung As Integer = 3
        If radAUFfrei.Checked = True Then aufstellung = 1
        If radAuf3cmneu.Checked = True Then aufstellung = 2

        Dim wrKennlinie As Integer = 2
        If frmwr.wrUsing = True Then wrKennlinie = 1

        strProjekt = strDateiname & ";" & tboVerlust1.Value & ";" & tboVerlust2.Value & ";" & tboVerlust4.Value & ";" & tboVerlust5.Value & ";" & tboVerlust6.Value & ";" _
            & modulname & ";" & strInvNAme & ";" & strings & ";" & moduleJeString & ";" & kennlinie & ";" & q & ";" & max & ";" & min & ";" _
            & intmodulanzahl & ";" & "!" & ";" & aufstellung & ";" & wrKennlinie & ";" & frmwr.dateiKennlinieWR

        ' Zweite Zeile im Aufbau, den Vergleich2prjladen liest: 1 Messdatei, 3 Datei der
        ' Inverterkennlinie, 6, 7, 9, 10, 11 Verlust 1, 2, 4, 5, 6, 12 Invertername, 13 Modulname,
        ' 14 Modulanzahl, 16 Aufstellung, 17 Inverterkennlinie. Der Leser überliest "!": es hält
        ' leere Felder besetzt, denn ein Feld gleich hinter ";" zählt er nicht als Trenner.
        Dim zeileB As String = "!;!" & strDateiname & ";!;!" & frmwr.dateiKennlinieWR & ";!;!;" & tboVerlust1.Value & ";" & tboVerlust2.Value & ";!;" _
            & tboVerlust4.Value & ";" & tboVerlust5.Value & ";" & tboVerlust6.Value & ";!" & strInvNAme & ";!" & modulname & ";" _
            & intmodulanzahl & ";!;" & aufstellung & ";" & wrKennlinie

        Try
            Dim sw As New StreamWriter(dateiProjekt, False)
            sw.WriteLine(strProjekt)
            sw.WriteLine(zeileB)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show(res.Read_ResX(language, 403), "Speichern nicht möglich!", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    ''' <summary>
    ''' Projektdatei anlegen oder öffnen. Eine neue oder leere Datei wird mit der jetzigen
    ''' Auswertung angelegt (ProjektSpeichern). Eine vorhandene wird gelesen (Aufbau bei
    ''' ProjektSpeichern): Verluste, Modul, Inverter, Strings, Module je String und Kennlinie
    ''' (strdyneta, über eta_frm mit der Anordnung angewandt), Aufstellung und Inverterkennlinie;
    ''' dann wird die Messdatei eingelesen wie nach btnMesswerte_einlesen, über tmrStartLaden.
    ''' </summary>
    Sub Projekt_erstellen(ByVal strDatei As String)
        dateiProjekt = strDatei

        If File.Exists(strDatei) = False OrElse New FileInfo(strDatei).Length = 0 Then
            ProjektSpeichern()
            Exit Sub
        End If

        Dim ireader As New StreamReader(strDatei)
        strProjekt = ireader.ReadLine
        ireader.Close()

        Dim parameter As String() = strProjekt.Split(CType(";", Char))
        Try
            ' Erst Text, wie Vergleich2prjladen: die ValueChanged-Handler der Verluste 2 bis 6 lesen
            ' Text, den ein gesetzter Value erst nach dem Ereignis nachführt. Dann Value: gesetzten
            ' Text übernimmt das Feld nicht immer (nach einer Eingabe nicht), Value samt Ereignis schon.
            tboVerlust1.Text = CStr(CDec(CDbl(parameter(1))))
            tboVerlust2.Text = CStr(CDec(CDbl(parameter(2))))
            tboVerlust4.Text = CStr(CDec(CDbl(parameter(3))))
            tboVerlust5.Text = CStr(CDec(CDbl(parameter(4))))
            tboVerlust6.Text = CStr(CDec(CDbl(parameter(5))))
            tboVerlust1.Value = CDec(CDbl(parameter(1)))
            tboVerlust2.Value = CDec(CDbl(parameter(2)))
            tboVerlust4.Value = CDec(CDbl(parameter(3)))
            tboVerlust5.Value = CDec(CDbl(parameter(4)))
            tboVerlust6.Value = CDec(CDbl(parameter(5)))

            Dim db As New datenbank()
            db.NameSuchen(parameter(6))
            Dim invdb As New inverterdb()
            invdb.invnamesuchen(parameter(7))

            intAnzString = CInt(parameter(8))
            intAnzModulString = CInt(parameter(9))
            intmodulanzahl = intAnzString * intAnzModulString
            If parameter(10) = "B" Then
                strdyneta = "B;" & CInt(parameter(11)) & ";" & CInt(parameter(12)) & ";" & CInt(parameter(13)) & ";" & intAnzModulString & ";" & intAnzString
            ElseIf parameter(10) <> "" Then
                strdyneta = parameter(10) & ";" & intAnzModulString & ";" & intAnzString
            End If
            If intAnzModulString > 1 Or intAnzString > 1 Then
                boolerweitereModule = True
            Else
                boolerweitereModule = False
            End If
            If parameter(10) <> "" Then
                ' Kennlinie (200 Stufen) und Anordnung anwenden wie "Übernehmen" in eta_frm
                ' (Button1_Click), das strdyneta beim Laden liest.
                ReDim dbldyneta(199)
                Dim frmKennlinie As New eta_frm()
                frmKennlinie.Show()
                frmKennlinie.Button1.Enabled = True
                frmKennlinie.Button1.PerformClick()
            End If

            If parameter.Length > 18 Then
                intmodulanzahl = CInt(parameter(14))
                ' Wie radAUFfrei_Click, radAuf3cmneu_Click und radAUfisoliert_Click.
                Select Case CInt(parameter(16))
                    Case 1
                        radAUFfrei.Checked = True
                        intAufstellung = -0.08
                        txtabgelesen.Panels(2).Text = res.Read_ResX(language, 183)
                        strAufstellung = res.Read_ResX(language, 183)
                    Case 2
                        radAuf3cmneu.Checked = True
                        intAufstellung = 0
                        txtabgelesen.Panels(2).Text = res.Read_ResX(language, 184)
                        strAufstellung = res.Read_ResX(language, 184)
                    Case 3
                        radAUfisoliert.Checked = True
                        intAufstellung = 0.08
                        txtabgelesen.Panels(2).Text = res.Read_ResX(language, 185)
                        strAufstellung = res.Read_ResX(language, 185)
                End Select
                frmwr.wrUsing = (CInt(parameter(17)) = 1)
                frmwr.dateiKennlinieWR = parameter(18)
            End If
        Catch ex As Exception
            MsgBox(res.Read_ResX(language, 261) & vbCr & ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try

        ' Messdatei einlesen wie btnMesswerte_einlesen_Click nach der Dateiwahl.
        If parameter(0) = "" Then
            Exit Sub
        End If
        buttonKickOff()
        DatenZuruecksetzen()
        menAnzWoche.Enabled = True
        menAnzMonat.Enabled = True
        menAnzgesZeit.Enabled = True
        strDateiname = parameter(0)
        tmrStartLaden.Enabled = True

        lblStatus_Anzeige.Text = res.Read_ResX(language, 164)
        lblStatus_Anzeige.ForeColor = Color.Red
    End Sub

    ''' <summary>
    ''' Frühere Daten weg vor dem Laden: btnMesswerte_einlesen_Click, Projekt öffnen,
    ''' Dateien zusammenfügen und Startdatum ändern (diese laden danach über tmrStartLaden).
    ''' </summary>
    Friend Sub DatenZuruecksetzen()
        berechnetOK = False
        dayCounter = 0
        pageCounter = 0
        smaltable.Clear()
        table.Rows.Clear()
        resultAllTable.Clear()
        resultPartTable.Clear()
        intervall = 0
    End Sub

    Private Sub menProjOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menProjOff.Click
        btnproopen_Click(sender, e)
    End Sub

    Private Sub menProjSpei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menProjSpei.Click
        ProjektSpeichern()
    End Sub

    ''' <summary>
    ''' Neues Projekt: fragt einen neuen Namen und legt die Datei mit der jetzigen Auswertung an.
    ''' (MenuItem14_Click ist der Name des Handlers von menopt1600x900.)
    ''' </summary>
    Private Sub MenuItem14_Click_3(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        dateiProjekt = ""
        ProjektSpeichern()
    End Sub

End Class
