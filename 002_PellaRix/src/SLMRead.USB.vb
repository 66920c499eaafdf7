' Reads a device's stored data over a HID-to-UART USB link, or hands off to RS232lesen when RS232
' is chosen, and turns the received text into tables for evaluation. The button handler sets the
' transfer-mode flags and calls USBlesen, which reopens the HID link, sets the baud rate and asks
' for a file name through speichern. leseUSB then sends the start bytes, runs leseThread on its
' own thread while the form thread animates the progress bar, and closes the link before calling
' dtauswerten. Form-level fields (intdeviceID, status, baudrate, telegrammdatei, sw and the
' DataTables) carry state between these steps. dateiladen passes the saved file to frmPellaRix and
' disposes this form.
Imports PellaRix.Module1
Imports ChartFX.WinForms
Imports System.Threading
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System.IO
Imports System.Globalization.CultureInfo

Partial Public Class SLMRead
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Moves ende forward by valuecount steps of the interval code: 6, 60 and 1 are minutes, and 10
    ''' is seconds. For example, a start plus 3 values at code 6 gives 18 minutes later. If the
    ''' shared valuecount is still 0, it is first set to anzahlds, and it stays set for later calls.
    ''' Any other interval code assigns no result, so the function returns the default DateTime.
    ''' </summary>
    Public Function endDatumermitteln(ByVal ende As DateTime, ByVal intervall As Integer, ByVal anzahlds As Integer) As DateTime

        Dim i As Integer = 0
        If valuecount = 0 Then
            valuecount = anzahlds
        End If
        If intervall = 6 Then
            While Not valuecount = i
                ende = DateAdd(DateInterval.Minute, 6, ende)
                i = i + 1
            End While
            endDatumermitteln = ende
        ElseIf intervall = 60 Then
            While Not valuecount = i
                ende = DateAdd(DateInterval.Minute, 60, ende)
                i = i + 1
            End While
            endDatumermitteln = ende
        ElseIf intervall = 1 Then
            While Not valuecount = i
                ende = DateAdd(DateInterval.Minute, 1, ende)
                i = i + 1
            End While
            endDatumermitteln = ende
        ElseIf intervall = 10 Then
            While Not valuecount = i
                ende = DateAdd(DateInterval.Second, 10, ende)
                i = i + 1
            End While
            endDatumermitteln = ende
        Else

        End If
    End Function

    ''' <summary>
    ''' Replaces all three tables with empty new ones: dteinlesen holds one raw line per row,
    ''' dtauswertung holds two decimal columns, and dttelegramme holds one string column. The Tele
    ''' column is also kept in the field spatele.
    ''' </summary>
    Sub dterstellen()
        dteinlesen = New DataTable
        Dim dc As New DataColumn("strEingelesen", GetType(String))
        dteinlesen.Columns.Add(dc)
        dtauswertung = New DataTable
        Dim dcauswforce As New DataColumn("dblPtotal", GetType(Decimal))
        Dim dchufembrane As New DataColumn("dblTemperatur", GetType(Decimal))
        dtauswertung.Columns.Add(dcauswforce)
        dtauswertung.Columns.Add(dchufembrane)
        dttelegramme = New DataTable
        spatele = New DataColumn("Tele", GetType(String))
        dttelegramme.Columns.Add(spatele)

    End Sub
    ''' <summary>
    ''' Hands the saved file name to frmPellaRix and clears its table. It then enables that form's
    ''' tmrStartLaden timer to start loading, shows status text 164 in red and disposes this form.
    ''' Only FileLoadException is caught here.
    ''' </summary>
    Sub dateiladen()
        Try
            frmPellaRix.BringToFront()
            With frmPellaRix
                .table.Rows.Clear()
                .strDateiname = filename
                .tmrStartLaden.Enabled = True
                .lblStatus_Anzeige.Text = res.Read_ResX(language, 164)
                .lblStatus_Anzeige.ForeColor = System.Drawing.Color.Red
                .buttonKickOff()
                .buttonKickOn()
                .Enabled = True
            End With
            Me.Dispose()

        Catch ex As System.IO.FileLoadException
            MessageBox.Show("File could not be loaded" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the string from its last character to its first and adds 2 raised to the character's
    ''' distance from the right end for each "1". For example, "1011" gives 8 + 2 + 1 = 11. Any
    ''' character other than "1" counts as 0, and an empty string gives 0.
    ''' </summary>
    Function Bin2Dec(ByVal sBinValue As String) As Long
        Dim lLen As Long
        Dim lLoop As Long
        lLen = Len(sBinValue)
        For lLoop = lLen To 1 Step -1
            Bin2Dec = Bin2Dec + IIf(Mid(sBinValue, lLoop, 1) = "1", 2 ^ (lLen - lLoop), 0)
        Next lLoop
    End Function

    ''' <summary>
    ''' The four item texts are the localized names of the USB choice. Every other item means RS232,
    ''' and only that mode enables the port list. On any exception, message 345 is appended to the
    ''' result box and SerialPort1 is closed.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnmanulese.Click
        Try
            If cbübertragung.SelectedItem = "USB Kabel" Or cbübertragung.SelectedItem = "USB cable" Or cbübertragung.SelectedItem = "Cable USB" Or cbübertragung.SelectedItem = "Cavo USB" Then
                boolusb = True
                boolrs232 = False
                ReadStart.Enabled = True
                btnmanulese.Enabled = True
                cboBR.Enabled = True
                cboPorts.Enabled = False
            Else
                boolrs232 = True
                boolusb = False
                btnmanulese.Enabled = True
                ReadStart.Enabled = True
                cboBR.Enabled = True
                cboPorts.Enabled = True
            End If
            If boolrs232 = True Then
                RS232lesen()
            End If
            If boolusb = True Then
                boolweiter = False
                boolweiter = False
                ' The baud rate comes from the combo's text. USBlesen only applies 4800, 38400 or
                ' 115200 to the device.
                baudrate = cboBR.Text()
                USBlesen()
            End If
        Catch ex As Exception
            ReadResult.AppendText(res.Read_ResX(language, 345))
            SerialPort1.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Applies the same mode flags and control states as the read button, without starting a
    ''' transfer.
    ''' </summary>
    Private Sub cbübertragung_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbübertragung.SelectedValueChanged

        If cbübertragung.SelectedItem = "USB Kabel" Or cbübertragung.SelectedItem = "USB cable" Or cbübertragung.SelectedItem = "Cable USB" Or cbübertragung.SelectedItem = "Cavo USB" Then
            boolusb = True
            boolrs232 = False
            ReadStart.Enabled = True
            btnmanulese.Enabled = True
            cboBR.Enabled = True
            cboPorts.Enabled = False
        Else
            boolrs232 = True
            boolusb = False
            btnmanulese.Enabled = True
            ReadStart.Enabled = True
            cboBR.Enabled = True
            cboPorts.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Asks the HID UART library for the device count, then tries indices from 0 to NUM. The first
    ''' index whose open returns status 0 is kept in intdeviceID, einmal is reset and the function
    ''' returns True. It returns False when counting fails or no device opens.
    ''' </summary>
    Function VerbindungErstellen() As Boolean
        status = HidUart_GetNumDevices(NUM, Nothing, Nothing)
        If status = 0 And NUM > 0 Then
            For i = 0 To NUM
                status = HidUart_Open(intdeviceID, i, 0, 0)
                If status = 0 Then
                    einmal = 0
                    Return True 'Verbindung aufbauen
                End If
            Next
        End If
        Return False
    End Function


    Public Sub USBlesen()
        ' Closes any handle left over from an earlier transfer so that the open below starts
        ' fresh.
        HidUart_Close(intdeviceID) 'Geöffnete Verbindung schließen
        Dim konnteHidOpen As Boolean = VerbindungErstellen() 'Verbindung aufbauen Aufruf von Funktion
        dttelegramme.Clear()

        If konnteHidOpen Then 'Wenn Verbindung HidOpen möglich dann...
            ' Any other baud value leaves the device's UART configuration unchanged.
            If baudrate = 4800 Then
                UsbBaudEinstellen(4800)
            ElseIf baudrate = 38400 Then
                UsbBaudEinstellen(38400)

            ElseIf baudrate = 115200 Then
                UsbBaudEinstellen(115200)

            End If

            Threading.Thread.Sleep(500) 'pausieren
            filename = speichern() ' speichern Dateien
            If filename Is Nothing Then Exit Sub ' abgebrochen: Meldung 340, das Fenster ist zu

            Try
                ' Both branches run the same read-out on the form's thread (as starter does), so
                ' leseUSB changes the controls there only; flag only counts the first start.
                If flag = 0 Then
                    leseUSB(filename)
                    flag = flag + 1
                Else


                    leseUSB(filename)


                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        Else
            MessageBox.Show(res.Read_ResX(language, 463))
        End If
    End Sub


    ''' <summary>
    ''' Only the three supported rates are written. The configuration is read back into local
    ''' variables that are then discarded, so only status reflects the result.
    ''' </summary>
    Public Sub UsbBaudEinstellen(ByVal baud As Integer)

        If baud = 4800 Then
            status = HidUart_SetUartConfig(intdeviceID, 4800, &H3, 0, 0, 0)

        ElseIf baud = 38400 Then
            status = HidUart_SetUartConfig(intdeviceID, 38400, &H3, 0, 0, 0)
        ElseIf baud = 115200 Then
            status = HidUart_SetUartConfig(intdeviceID, 115200, &H3, 0, 0, 0)
        End If
        Dim databits As Integer
        Dim gelesenebaud As Integer
        Dim parity As Integer
        Dim stopbits As Integer
        Dim flow As Integer

        status = HidUart_GetUartConfig(intdeviceID, gelesenebaud, databits, parity, stopbits, flow)
    End Sub

    ''' <summary>
    ''' Runs on the form's thread (starter, USBlesen), as it changes the controls directly; the
    ''' device is read meanwhile on leseThread.
    ''' </summary>
    Public Sub leseUSB(ByVal filename As String)
        Dim excep As String = res.Read_ResX(language, 342) ' USB was detected but it seems to be busy with an other software. Try to DISCONNECT and RECONNECT the cable to the PC. If no SLM is connected the USB cable will not be recognised")
        Dim initflag As Boolean = True
        Dim inits As Byte = &H4F ' O
        Dim initesf As Byte = &H3F ' ?
        Dim fbytewritten As Integer = 0

        telegrammdatei = filename
        ' Read and write timeouts of 500 ms each.
        status = HidUart_SetTimeouts(intdeviceID, 500, 500)

        Try
            Me.Invoke(UpdateReadINIT) 'Anzeige
            ReadResult.AppendText(ControlChars.CrLf & res.Read_ResX(language, 338))

        Catch ex As Exception

        End Try

        usbliest = 1
        ' The "?" byte is sent four times, 200 ms apart, before the single "O" byte.
        For zaehler As Integer = 0 To 3
            status = HidUart_Write(intdeviceID, initesf, 1, bytes)
            Threading.Thread.Sleep(200) ' warten 
        Next

        status = HidUart_Write(intdeviceID, inits, 1, bytes)

        Try
            Me.Invoke(UpdateReadINITERF) 'Anzeige
            ReadResult.AppendText(ControlChars.CrLf & res.Read_ResX(language, 341))

        Catch ex As Exception

        End Try

        ' sw is opened before the reading thread starts and closed only in Finally, after that
        ' thread has ended, so dtauswerten below reads a finished file.
        sw = New StreamWriter(telegrammdatei + ".tel")
        Try
            status = HidUart_FlushBuffers(intdeviceID, True, True)

            Try
                ReadResult.AppendText(ControlChars.CrLf & excep)

                Me.Invoke(UpdateReadLESE) 'Anzeige
            Catch ex As Exception
            End Try

            ' The device is read on a separate STA thread. Meanwhile this loop runs on the form
            ' thread, stepping the progress bar and wrapping it from 9990 back to 1, and DoEvents
            ' keeps the window responsive until the thread ends.
            Thread = New System.Threading.Thread(AddressOf leseThread)
            Thread.SetApartmentState(System.Threading.ApartmentState.STA)
            Thread.Start()
            Do
                Try
                    If pblesen.Value >= 9990 Then
                        pblesen.Value = 1
                    Else
                        pblesen.Value = pblesen.Value + 1
                    End If
                Catch ex As Exception
                    ' If setting the progress bar fails, the UpdateFORT display update is invoked
                    ' instead.
                    Me.Invoke(UpdateFORT) 'Anzeige
                End Try
                Application.DoEvents()
            Loop While Thread.IsAlive
            Try
                Me.Invoke(verbzu) ' verbindung zu
            Catch ex As Exception

            End Try

        Finally
            sw.Close()
        End Try
        dtauswerten()
    End Sub

    ''' <summary>
    ''' Nach dem USB-Download: die .tel-Datei (die Bytes des Geräts ab dem ersten 40er-Block, NUL
    ''' für nicht gelesene Bytes) an LF in Zeilen teilen, CR und NUL herausnehmen und die Zeilen
    ''' wie beim RS232-Lesen (lese) in dteinlesen legen; dann auswerten.
    ''' </summary>
    Sub dtauswerten()
        Dim inhalt As String
        Dim telezeile As String
        Dim tabellenzeile As DataRow
        Try
            Try
                Me.Invoke(Updateverarbeite) 'Anzeige
            Catch ex As Exception

            End Try
            dterstellen() 'Tabellen neu anlegen
            inhalt = System.IO.File.ReadAllText(telegrammdatei + ".tel")
            ' Each line has CR and NUL removed, and lines that end up empty are dropped. For
            ' example, "A" CR LF NUL NUL "B" LF gives the rows "A" and "B".
            For Each telezeile In inhalt.Split(ControlChars.Lf)
                telezeile = telezeile.Replace(ControlChars.Cr, "").Replace(ControlChars.NullChar, "")
                If telezeile.Length > 0 Then
                    tabellenzeile = dteinlesen.NewRow
                    tabellenzeile.Item("strEingelesen") = telezeile
                    dteinlesen.Rows.Add(tabellenzeile)
                End If
            Next
            ' The baud rate of this transfer is passed to auswerten together with the lines. Any
            ' failure while reading the file or evaluating is shown with message 347.
            auswerten(dteinlesen, baudrate)
        Catch ex As Exception
            MessageBox.Show("Error(1) : " & res.Read_ResX(language, 347) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Verbindung zu: nach einer Übertragung die HID-Verbindung schließen und die Anzeige des
    ''' Lesens zurücksetzen.
    ''' </summary>
    Sub verbindungzu()
        status = HidUart_Close(intdeviceID) ' usb schließen close
        usbliest = False
        pblesen.Value = 0
        ReadStart.Text = res.Read_ResX(language, 535)
        lblconect.Text = res.Read_ResX(language, 461)
        lblconect.ForeColor = Color.Black
        ' Centres the label in Panel1. For example, a panel width of 200 and a label width of 80
        ' give x = 60.
        lblconect.Location = New Point(CInt(Panel1.Bounds.Width / 2 - lblconect.Width / 2), CInt(Panel1.Bounds.Height / 2 - lblconect.Height / 2))
    End Sub


    ''' <summary>
    ''' Runs the same leseThread on the BackgroundWorker's thread instead of on leseUSB's own STA
    ''' thread.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        leseThread()
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

    End Sub
End Class
