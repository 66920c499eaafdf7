Imports Microsoft.Win32

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Zeitregistrierung: unter HKCU\Software\PellaRix2 (neben, nicht in Values) steht je ein
    ''' Uhrensatz mit der spätesten Uhrzeit (UTC-Ticks), die das Programm gesehen hat: "Uhr" ist
    ''' der globale Satz, "Uhr_&lt;MacNo&gt;" der Satz einer Gerätenummer; daneben steht unter
    ''' "Beginn" &amp; Satzname die Zeit der ersten Benutzung. Values listet nur die
    ''' freigeschalteten Geräte (Reg_frm). Eine erste Benutzung und eine Uhr, die nicht hinter dem
    ''' Satz steht, bestehen die Prüfung, solange der Auswertezeitraum seit der ersten Benutzung
    ''' läuft; eine vor den Satz zurückgestellte Uhr und ein abgelaufener Zeitraum nicht.
    ''' </summary>
    Const zeitregSchluessel As String = "Software\PellaRix2"
    Const freigabeSchluessel As String = "Software\PellaRix2\Values"
    Const uhrGlobal As String = "Uhr"
    ''' <summary>
    ''' Spielraum für das Nachstellen der Uhr durch die Zeitsynchronisation.
    ''' </summary>
    Const uhrSpielraumMinuten As Integer = 10
    ''' <summary>
    ''' Auswertezeitraum eines nicht freigeschalteten Messgeräts ab der ersten Benutzung.
    ''' </summary>
    Const auswertezeitraumTage As Integer = 30
    Const beginnVorsilbe As String = "Beginn"

    ''' <summary>
    ''' True, wenn die Gerätenummer (6 Zeichen, MacNo) freigeschaltet ist: Reg_frm hat unter
    ''' Values einen Wert mit dieser Nummer als Namen und dem 12-stelligen Code als Inhalt abgelegt.
    ''' </summary>
    Public Function codefrage(ByVal MacNo As String) As Boolean
        If MacNo Is Nothing OrElse MacNo.Trim = "" Then Return False
        Try
            Dim oKey As RegistryKey = Registry.CurrentUser.OpenSubKey(freigabeSchluessel, False)
            If oKey Is Nothing Then Return False
            Dim code As Object = oKey.GetValue(MacNo.Trim)
            oKey.Close()
            Return code IsNot Nothing AndAlso CStr(code).Length = 12
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Zeit vom Meltevo holen: prüft den globalen Uhrensatz.
    ''' </summary>
    Public Function ZeitPruefer2() As Boolean
        Return UhrPruefen(uhrGlobal)
    End Function

    ''' <summary>
    ''' Prüft den Uhrensatz der Gerätenummer MacNo (ohne Gerätenummer den globalen). vomGeraet
    ''' ist True nach dem Auslesen des Geräts: dann wird auch der globale Satz nachgeführt.
    ''' </summary>
    Public Function ZeitPruefer1(ByVal vomGeraet As Boolean) As Boolean
        If Not UhrPruefen(Uhrname()) Then Return False
        If vomGeraet Then UhrSetzen(uhrGlobal)
        zeitregOK = True
        Return True
    End Function

    ''' <summary>
    ''' Zweiter Zeitsetzer: führt den Uhrensatz der Gerätenummer (oder den globalen) und den
    ''' globalen auf die jetzige Zeit nach. Ein Satz wird nie zurückgesetzt.
    ''' </summary>
    Public Sub Zeitsetzer2()
        UhrSetzen(Uhrname())
        UhrSetzen(uhrGlobal)
    End Sub

    ''' <summary>
    ''' Beim Start: erste Benutzung legt den globalen Uhrensatz an; eine zurückgestellte Uhr lässt
    ''' zeitregOK auf False.
    ''' </summary>
    Sub FirstQuestion()
        zeitregOK = UhrPruefen(uhrGlobal)
    End Sub

    Private Function Uhrname() As String
        If MacNo Is Nothing OrElse MacNo.Trim = "" Then
            Return uhrGlobal
        Else
            Return uhrGlobal & "_" & MacNo.Trim
        End If
    End Function

    ''' <summary>
    ''' Liest den Satz; Nothing, wenn er fehlt. Ein unlesbarer Satz gilt als Zeitpunkt
    ''' DateTime.MaxValue, besteht also keine Prüfung.
    ''' </summary>
    Private Function UhrLesen(ByVal name As String) As Nullable(Of DateTime)
        Dim oKey As RegistryKey = Registry.CurrentUser.OpenSubKey(zeitregSchluessel, False)
        If oKey Is Nothing Then Return Nothing
        Dim wert As Object = oKey.GetValue(name)
        oKey.Close()
        If wert Is Nothing Then Return Nothing
        Dim ticks As Long
        If Long.TryParse(CStr(wert), Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, ticks) AndAlso ticks >= DateTime.MinValue.Ticks AndAlso ticks <= DateTime.MaxValue.Ticks Then
            Return New DateTime(ticks, DateTimeKind.Utc)
        End If
        Return DateTime.MaxValue
    End Function

    Private Sub UhrSchreiben(ByVal name As String, ByVal zeit As DateTime)
        Dim oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(zeitregSchluessel)
        oKey.SetValue(name, zeit.Ticks.ToString(Globalization.CultureInfo.InvariantCulture))
        oKey.Close()
    End Sub

    ''' <summary>
    ''' True bei erster Benutzung (der Satz und seine erste Benutzung werden angelegt) und wenn
    ''' die Uhr nicht vor dem Satz oder der ersten Benutzung steht (der Satz wird nachgeführt)
    ''' und der Auswertezeitraum seit der ersten Benutzung nicht abgelaufen ist.
    ''' </summary>
    Private Function UhrPruefen(ByVal name As String) As Boolean
        Try
            Dim jetzt As DateTime = DateTime.UtcNow
            Dim satz As Nullable(Of DateTime) = UhrLesen(name)
            If satz.HasValue AndAlso jetzt.AddMinutes(uhrSpielraumMinuten) < satz.Value Then
                Return False
            End If
            Dim beginn As DateTime = BeginnSetzen(name, satz, jetzt)
            If jetzt.AddMinutes(uhrSpielraumMinuten) < beginn OrElse jetzt > beginn.AddDays(auswertezeitraumTage) Then
                Return False
            End If
            If Not satz.HasValue OrElse jetzt > satz.Value Then UhrSchreiben(name, jetzt)
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Sub UhrSetzen(ByVal name As String)
        Try
            Dim jetzt As DateTime = DateTime.UtcNow
            Dim satz As Nullable(Of DateTime) = UhrLesen(name)
            BeginnSetzen(name, satz, jetzt)
            If Not satz.HasValue OrElse jetzt > satz.Value Then UhrSchreiben(name, jetzt)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Liest die erste Benutzung des Satzes; fehlt sie, wird sie angelegt: mit der Zeit des
    ''' Satzes, wenn es ihn schon gibt, sonst mit jetzt.
    ''' </summary>
    Private Function BeginnSetzen(ByVal name As String, ByVal satz As Nullable(Of DateTime), ByVal jetzt As DateTime) As DateTime
        Dim beginn As Nullable(Of DateTime) = UhrLesen(beginnVorsilbe & name)
        If beginn.HasValue Then Return beginn.Value
        Dim erste As DateTime = If(satz.HasValue AndAlso satz.Value < jetzt, satz.Value, jetzt)
        UhrSchreiben(beginnVorsilbe & name, erste)
        Return erste
    End Function

End Class
