Imports System.IO
Imports System.Math
Imports System.Globalization

''' <summary>
''' Benutzerdefinierte Wirkungsgradkennlinie des Wechselrichters: fünf Arbeitspunkte (Leistung
''' intWRo2..intWRo6 in W, Wirkungsgrad intWRn2..intWRn6 in %) und je Abschnitt ein Koeffizient
''' cc1..cc5, mit denen berechnenTabelle pmppv = WRVerl * Pmpp * intWRnk * (1 + cck * Log(Pmpp / intWRok)) / 100
''' rechnet. Die Form wird einmal erzeugt (frmPellaRix.New) und nur versteckt, nie geschlossen.
''' </summary>
Public Class WR_frm
    Public strCBOLANG As String
    Public language As String
    Public kennlinieOkWr As Boolean = False
    Public wrUsing As Boolean = False
    ''' <summary>
    ''' Kennliniendatei aus einer Projektdatei; sie wird beim nächsten Anzeigen geladen.
    ''' </summary>
    Public dateiKennlinieWR As String = ""
    Dim dateiGeladen As String = ""

    Public intWRo2, intWRo3, intWRo4, intWRo5, intWRo6 As Double
    Public intWRn2, intWRn3, intWRn4, intWRn5, intWRn6 As Double
    Public cc1, cc2, cc3, cc4, cc5 As Double

    ''' <summary>
    ''' Übernimmt die Arbeitspunkte und berechnet die Koeffizienten so, dass die Kennlinie durch
    ''' alle fünf Punkte geht: im Abschnitt bis intWRok gilt Faktor intWRnk, am unteren Punkt
    ''' intWRo(k-1) ergibt sich intWRn(k-1). Unterhalb intWRo2 wird der erste Abschnitt verlängert.
    ''' </summary>
    Public Function Kennlinieberechnen() As Boolean
        intWRo2 = nudWRo2.Value : intWRn2 = nudWRn2.Value
        intWRo3 = nudWRo3.Value : intWRn3 = nudWRn3.Value
        intWRo4 = nudWRo4.Value : intWRn4 = nudWRn4.Value
        intWRo5 = nudWRo5.Value : intWRn5 = nudWRn5.Value
        intWRo6 = nudWRo6.Value : intWRn6 = nudWRn6.Value

        kennlinieOkWr = False
        If Not (intWRo2 < intWRo3 And intWRo3 < intWRo4 And intWRo4 < intWRo5 And intWRo5 < intWRo6) Then
            lblWRStatus.Text = "Die Leistungen müssen aufsteigen."
            Return False
        End If

        cc1 = (intWRn3 / intWRn2 - 1) / Log(intWRo3 / intWRo2)
        cc2 = (intWRn2 / intWRn3 - 1) / Log(intWRo2 / intWRo3)
        cc3 = (intWRn3 / intWRn4 - 1) / Log(intWRo3 / intWRo4)
        cc4 = (intWRn4 / intWRn5 - 1) / Log(intWRo4 / intWRo5)
        cc5 = (intWRn5 / intWRn6 - 1) / Log(intWRo5 / intWRo6)
        kennlinieOkWr = True
        lblWRStatus.Text = "Kennlinie übernommen."
        Return True
    End Function

    Private Sub btnWRlinie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWRlinie.Click
        Kennlinieberechnen()
    End Sub

    ''' <summary>
    ''' Eine Zeile: W;Name;Nennleistung;Umin;Umax;o2;n2;o3;n3;o4;n4;o5;n5;o6;n6 (Zahlen mit Punkt).
    ''' </summary>
    Private Sub btnWRlinesave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWRlinesave.Click
        Dim inv As CultureInfo = CultureInfo.InvariantCulture
        Dim strKennlinieSpeichern As String = "W;" & tboWRKennlinienname.Text.Replace(";", ",") & ";" & tboWRNennP.Text & ";" & tboWRUmin.Text & ";" & tboWRUmax.Text
        For Each nud As NumericUpDown In New NumericUpDown() {nudWRo2, nudWRn2, nudWRo3, nudWRn3, nudWRo4, nudWRn4, nudWRo5, nudWRn5, nudWRo6, nudWRn6}
            strKennlinieSpeichern &= ";" & nud.Value.ToString(inv)
        Next
        If saveKennlinieWRdlg.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        Try
            File.WriteAllText(saveKennlinieWRdlg.FileName, strKennlinieSpeichern)
            lblWRStatus.Text = Path.GetFileName(saveKennlinieWRdlg.FileName) & " erfolgreich gespeichert"
        Catch ex As Exception
            lblWRStatus.Text = "speichern fehlgeschlagen"
        End Try
    End Sub

    Private Sub btnWRlineopen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWRlineopen.Click
        If openKennlinieWRdlg.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        Kennlinieladen(openKennlinieWRdlg.FileName)
    End Sub

    Public Sub Kennlinieladen(ByVal strDateiName As String)
        Dim inv As CultureInfo = CultureInfo.InvariantCulture
        Try
            Dim strKennlinieArray() As String = File.ReadAllLines(strDateiName)(0).Split(";"c)
            tboWRKennlinienname.Text = strKennlinieArray(1)
            tboWRNennP.Text = strKennlinieArray(2)
            tboWRUmin.Text = strKennlinieArray(3)
            tboWRUmax.Text = strKennlinieArray(4)
            Dim i As Integer = 5
            For Each nud As NumericUpDown In New NumericUpDown() {nudWRo2, nudWRn2, nudWRo3, nudWRn3, nudWRo4, nudWRn4, nudWRo5, nudWRn5, nudWRo6, nudWRn6}
                nud.Value = Decimal.Parse(strKennlinieArray(i), inv)
                i += 1
            Next
            dateiGeladen = strDateiName
            If Kennlinieberechnen() Then
                lblWRStatus.Text = Path.GetFileName(strDateiName) & " erfolgreich geladen"
            End If
        Catch ex As Exception
            lblWRStatus.Text = "laden fehlgeschlagen"
        End Try
    End Sub

    ''' <summary>
    ''' Eine Kennliniendatei aus dem Projekt wird geladen, sobald die Form gezeigt wird.
    ''' </summary>
    Private Sub WR_frm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible AndAlso dateiKennlinieWR <> "" AndAlso dateiKennlinieWR <> dateiGeladen AndAlso File.Exists(dateiKennlinieWR) Then
            Kennlinieladen(dateiKennlinieWR)
        End If
    End Sub

    Private Sub btnwrclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnwrclose.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' frmPellaRix hält die eine Instanz frmwr; Schließen versteckt sie nur.
    ''' </summary>
    Private Sub WR_frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
