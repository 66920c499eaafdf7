' Connection handling and read feedback for the SLMRead form. Choosing a transfer mode enables the
' set, clock and calibration buttons. The device search closes any open HID-UART handle,
' reconnects through Verbinden and shows the device description in ReadResult. The manual
' checkboxes switch between manual port settings and ReadStart. The update methods append status
' text to ReadStart or ReadResult, or step pblesen. Callers set strlese, strlesevorgang,
' strschreibe or strverarbeite before invoking the matching updateReadres method.
Imports System.Math
Partial Public Class SLMRead
    Inherits System.Windows.Forms.Form

    Private Sub cbübertragung_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbübertragung.SelectedIndexChanged
        ' The same mode is matched in German, English, Spanish and Italian. All three modes enable
        ' the same three buttons. Any other selection shows message 391 and leaves the buttons as
        ' they were.
        If cbübertragung.SelectedItem = "USB Kabel" Or cbübertragung.SelectedItem = "USB cable" Or cbübertragung.SelectedItem = "Cable USB" Or cbübertragung.SelectedItem = "Cavo USB" Then
            btnset.Enabled = True
            btnreadclock.Enabled = True
            btnkalib.Enabled = True
        ElseIf cbübertragung.SelectedItem = "serielle Schnittstelle(RS232)" Or cbübertragung.SelectedItem = "Serial port (RS232)" Or cbübertragung.SelectedItem = "Puerto serial (RS232)" Or cbübertragung.SelectedItem = "Porta seriale (RS232)" Then
            btnset.Enabled = True
            btnreadclock.Enabled = True
            btnkalib.Enabled = True
        ElseIf cbübertragung.SelectedItem = "RS232 - USB Adapter" Or cbübertragung.SelectedItem = "RS232 to USB adapter" Or cbübertragung.SelectedItem = "Adaptador RS232 a USB" Or cbübertragung.SelectedItem = "Adatattore porta seriale (RS232) - USB" Then
            btnset.Enabled = True
            btnreadclock.Enabled = True
            btnkalib.Enabled = True
        Else
            MessageBox.Show(res.Read_ResX(language, 391))
        End If

    End Sub

    Private Sub btnmacsuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmacsuchen.Click
        Dim str As String
        MessageBox.Show(res.Read_ResX(language, 445), "MelteVo", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' The handle is reset and closed before reconnecting, so a handle from an earlier search
        ' does not stay open when VerbindungErstellen opens the device again.
        status = HidUart_Reset(intdeviceID)
        status = HidUart_Close(intdeviceID)
        str = Verbinden()
        Me.ReadResult.Text = str
        ' Recentres the label after its text, and so its width, has changed. For example, a panel
        ' 400 wide and a label 120 wide give x = 200 - 60 = 140.
        Me.lblconect.Location = New System.Drawing.Point(CInt(Panel1.Bounds.Width / 2 - Me.lblconect.Width / 2), CInt(Panel1.Bounds.Height / 2 - Me.lblconect.Height / 2))
    End Sub

    ''' <summary>
    ''' Gerät suchen: über die HID-Brücke verbinden und melden, welcher MelteVo gefunden wurde
    ''' (Produkt, Seriennummer, VID/PID). Die Verbindung bleibt offen; "Auslesen starten" ohne
    ''' manuelle Einstellung liest über sie.
    ''' </summary>
    Function Verbinden() As String
        Dim offen As Boolean = False
        Dim geraet As Integer
        ' The native call fills these 260-character buffers. Without the NUL cut below, the
        ' padding spaces would remain and only the Trim calls remove them.
        Dim produkt As String = Space(260)
        Dim seriennr As String = Space(260)
        Dim dvid, dpid, drn As Integer
        Dim meldung As String

        ' On failure the label shows message 463 in red, and the same text goes back to the caller
        ' for ReadResult.
        If VerbindungErstellen() = False Then 'kein Gerät gefunden
            lblconect.Text = res.Read_ResX(language, 463)
            lblconect.ForeColor = Color.Red
            Return res.Read_ResX(language, 463)
        End If
        geraet = i 'Index des geöffneten Geräts aus VerbindungErstellen
        status = HidUart_IsOpened(intdeviceID, offen)

        ' Die Texte werden in die übergebenen Strings geschrieben und mit NUL beendet.
        status = HidUart_GetString(geraet, 0, "", produkt, 6)
        If produkt.IndexOf(Chr(0)) > -1 Then produkt = produkt.Substring(0, produkt.IndexOf(Chr(0)))
        status = HidUart_GetString(geraet, 0, "", seriennr, 4)
        If seriennr.IndexOf(Chr(0)) > -1 Then seriennr = seriennr.Substring(0, seriennr.IndexOf(Chr(0)))
        ' These values are shown in hexadecimal, so a VID of 4660 is displayed as "1234".
        status = HidUart_GetAttributes(geraet, 0, 0, dvid, dpid, drn)

        ' offen is concatenated as True or False after the text of message 341.
        meldung = res.Read_ResX(language, 341) & ": " & offen & vbCrLf & produkt.Trim & vbCrLf & "Serial: " & seriennr.Trim & vbCrLf & "VID " & Hex(dvid) & "  PID " & Hex(dpid) & "  Release " & Hex(drn)
        lblconect.Text = produkt.Trim
        lblconect.ForeColor = Color.Green
        Return meldung
    End Function

    Private Sub cbmanuell_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbmanuell.CheckedChanged
        ' Manual mode unlocks the transfer mode, port and baud rate selectors and blocks
        ' ReadStart. btnmanulese stays enabled in both states.
        If cbmanuell.Checked = True Then
            cbübertragung.Enabled = True
            cboPorts.Enabled = True
            cboBR.Enabled = True
            btnmanulese.Enabled = True
            ReadStart.Enabled = False
        Else
            cbübertragung.Enabled = False
            cboPorts.Enabled = False
            cboBR.Enabled = False
            btnmanulese.Enabled = True
            ReadStart.Enabled = True
        End If
    End Sub

    Sub werterhöhen()
        ' The bar cycles from 1 to 94 and starts again, so it shows that work is going on rather
        ' than how much is done.
        If Me.pblesen.Value >= 94 Then
            Me.pblesen.Value = 1
        Else
            Me.pblesen.Value += 1
        End If
    End Sub
    Private Sub cbmessungstarten_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbmessungstarten.CheckedChanged
        If cbmessungstarten.Checked = True Then
            ' Each check appends message 489 to the current text. Unchecking replaces the whole
            ' text with message 450.
            Me.btnkalib.Text &= " " & res.Read_ResX(language, 489)
        Else
            Me.btnkalib.Text = res.Read_ResX(language, 450)
        End If
    End Sub

    Sub ReadstartupdateINIT()
        ' Each call adds one more line to the button text. Refresh repaints at once instead of
        ' waiting for the message loop.
        Me.ReadStart.Text &= vbNewLine & res.Read_ResX(language, 338)
        Me.ReadStart.Refresh()
    End Sub
    Sub ReadstartupdateINITERF()
        Me.ReadStart.Text &= vbNewLine & res.Read_ResX(language, 341)
        Me.ReadStart.Refresh()
    End Sub
    Sub ReadstartupdateLESE()
        Me.ReadStart.Text &= vbNewLine & res.Read_ResX(language, 342)
        Me.ReadStart.Refresh()
    End Sub
    Sub updatefortschritt()
        If Me.pblesen.Value >= 94 Then
            Me.pblesen.Value = 1
        Else
            Me.pblesen.Value += 1
        End If
        Me.pblesen.Refresh()
        ' Repaints the whole form, not only the bar, so the other controls update during a long
        ' read.
        Me.Refresh()


    End Sub

    ''' <summary>
    ''' Meldungen während des Lesens im ReadResult (für Me.Invoke aus den Lesethreads).
    ''' </summary>
    Sub updateReadres()
        Me.ReadResult.AppendText(vbCrLf & strlese)
    End Sub

    Sub updateReadres2()
        ' One dot per call acts as a heartbeat without adding a new line.
        Me.ReadResult.AppendText(".")
    End Sub

    Sub updateReadres3()
        Me.ReadResult.AppendText(vbCrLf & res.Read_ResX(language, 343))
    End Sub

    Sub updateReadreslesestart()
        Me.ReadResult.AppendText(vbCrLf & strlesevorgang)
    End Sub

    Sub updateReadresschreibe()
        Me.ReadResult.AppendText(vbCrLf & strschreibe)
    End Sub

    Sub updateReadresverarbeite()
        Me.ReadResult.AppendText(vbCrLf & strverarbeite)
    End Sub

    Private Sub cbmanu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbmanu.CheckedChanged
        ' Has the same effect on the controls as cbmanuell, so either checkbox switches between
        ' manual and automatic reading.
        If cbmanu.Checked = True Then
            cbübertragung.Enabled = True
            cboPorts.Enabled = True
            cboBR.Enabled = True
            btnmanulese.Enabled = True
            ReadStart.Enabled = False
        Else
            cbübertragung.Enabled = False
            cboPorts.Enabled = False
            cboBR.Enabled = False
            btnmanulese.Enabled = True
            ReadStart.Enabled = True
        End If
    End Sub

End Class
