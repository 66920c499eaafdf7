' Sends device settings to a connected measuring instrument and sets or reads its clock, over
' either a USB HID-to-UART bridge (when boolusb is set) or SerialPort1 (when boolrs232 is set).
' Each USB path opens the connection with VerbindungErstellen, sets the baud rate from cboBR
' through UsbBaudEinstellen, flushes both directions, then writes single bytes with HidUart_Write
' and collects the reply byte by byte with HidUart_Read into the form's shared readBuffer fields
' and zeichen characters. Replies are scanned for a marker letter; clock replies carry twelve
' digits ddMMyyHHmmss that are rebuilt into a date string and parsed with CDate. After a USB
' exchange the verbzu delegate is run on the form's thread, while the clock handlers' serial paths
' send text commands and read answers with ReadLine. Results go to the ReadResult text box or to
' message boxes with texts looked up through PellaRix.res.Read_ResX.
Partial Public Class SLMRead
    Inherits System.Windows.Forms.Form

    '++++++++++++++++ Bytes Zeichen ++++++++++++++++++++++++++

    Private Sub btnset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnset.Click


        Dim datum As String
        Dim stunde As String
        Dim minute As String
        Dim sekunde As String
        Dim i As Integer = 0
        Dim j As Integer = 1
        Dim dummy As Integer = 0
        Dim result As String
        Dim response As String
        Dim antwort As String


        Dim z As Integer = 0
        Dim bool As Boolean = False
        ' &H54 is the character "T", the same command letter the serial branch puts in front of
        ' its text command.
        Dim sendCMD As Byte = &H54
        Dim bytRESERVE, bytyear, bytmonth, bytday, bythour, bytminute, bytsecond, bytstuff0, bytstuff1, bytstuff2, bytstuff3, bytstuff4 As Byte

        Dim schreibeBuffer(15) As Byte
        schreibeBuffer(0) = &H0
        schreibeBuffer(1) = &H0
        schreibeBuffer(2) = &H0
        schreibeBuffer(3) = &H0
        schreibeBuffer(4) = &H0
        schreibeBuffer(5) = &H0
        schreibeBuffer(6) = &H0
        schreibeBuffer(7) = &H0
        schreibeBuffer(8) = &H0
        schreibeBuffer(9) = &H0
        schreibeBuffer(10) = &H0
        schreibeBuffer(11) = &H0
        schreibeBuffer(12) = &H0
        schreibeBuffer(13) = &H0
        schreibeBuffer(14) = &H0
        schreibeBuffer(15) = &H0

        Dim myValue As String
        Dim zeit As DateTime

        Dim ready As Char

        ' These are declared here so the Catch clauses in the serial branch can name them as their
        ' exception variables.
        Dim timeouts As System.TimeoutException
        Dim exp As System.Exception

        Dim zeit2 As DateTime


        Try

            ' The reply fields are form-level and also used by the other handlers, so they are
            ' zeroed here to keep bytes from an earlier exchange out of this reply.
            readBuffer = &H0
            readbuffer1 = &H0
            readbuffer2 = &H0
            readBuffer3 = &H0
            readbuffer4 = &H0
            readbuffer5 = &H0
            readBuffer6 = &H0
            readbuffer7 = &H0
            readbuffer8 = &H0
            readbuffer9 = &H0
            readBuffer10 = &H0
            readbuffer11 = &H0
            readbuffer12 = &H0
            readBuffer13 = &H0
            readbuffer14 = &H0

            If boolusb = True Then

                zeit = (System.DateTime.Now)

                ' Assigning the Date to a String uses the current culture's short date and, since
                ' the time is midnight, leaves out the time part. The three Remove calls assume
                ' the layout "dd.MM.yyyy": the first drops the dot after the day, the second the
                ' dot after the month, the third the first two year digits, leaving "ddMMyy".
                datum = zeit.Date
                datum = datum.Remove(2, 1)
                datum = datum.Remove(4, 1)
                datum = datum.Remove(4, 2)

                zeit = (System.DateTime.Now)

                ' Hour, Minute and Second turn into strings without leading zeros, so single
                ' digits are padded below; an hour of 9 gives "9" and then "09".
                stunde = zeit.Hour
                zeit = (System.DateTime.Now)
                minute = zeit.Minute
                zeit = (System.DateTime.Now)
                sekunde = zeit.Second

                If sekunde.Length = 1 Then
                    sekunde = "0" & sekunde
                End If


                If minute.Length = 1 Then
                    minute = "0" & minute
                End If


                If stunde.Length = 1 Then
                    stunde = "0" & stunde
                End If

                ' With the assumed culture layout this is twelve characters: day, month, year,
                ' hour, minute and second, two digits each.
                myValue = datum & stunde & minute & sekunde

                ' Fewer than 12 characters means the culture date did not reduce to six digits;
                ' then only the message is shown and nothing is sent to the device.
                If myValue.Length < 12 Then

                    ReadResult.AppendText(PellaRix.res.Read_ResX(PellaRix.language, 398))
                    Exit Sub

                Else

                    ' Whatever the variable names say, the twelve bytes take the characters of
                    ' myValue in string order, so the first two carry the day digits, the next two
                    ' the month and so on; Asc gives each digit's character code.
                    bytyear = Asc(myValue.Substring(0, 1))
                    bytmonth = Asc(myValue.Substring(1, 1))
                    bytday = Asc(myValue.Substring(2, 1))
                    bythour = Asc(myValue.Substring(3, 1))
                    bytminute = Asc(myValue.Substring(4, 1))
                    bytsecond = Asc(myValue.Substring(5, 1))
                    bytstuff0 = Asc(myValue.Substring(6, 1))
                    bytstuff1 = Asc(myValue.Substring(7, 1))
                    bytstuff2 = Asc(myValue.Substring(8, 1))
                    bytRESERVE = Asc(myValue.Substring(9, 1))
                    bytstuff3 = Asc(myValue.Substring(10, 1))
                    bytstuff4 = Asc(myValue.Substring(11, 1))


                    schreibeBuffer(0) = sendCMD
                    schreibeBuffer(1) = bytyear
                    schreibeBuffer(2) = bytmonth
                    schreibeBuffer(3) = bytday
                    schreibeBuffer(4) = bythour
                    schreibeBuffer(5) = bytminute
                    schreibeBuffer(6) = bytsecond
                    schreibeBuffer(7) = bytstuff0
                    schreibeBuffer(8) = bytstuff1
                    schreibeBuffer(9) = bytstuff2
                    schreibeBuffer(10) = bytRESERVE
                    schreibeBuffer(11) = bytstuff3
                    schreibeBuffer(12) = bytstuff4

                End If

                ' The connection is opened only after the payload is built, so the length check
                ' above can leave without touching the device.
                VerbindungErstellen()

                ' Only 4800, 38400 and 115200 change the bridge rate; any other selection leaves
                ' the rate as it was.
                baudrate = cboBR.SelectedValue

                If baudrate = 4800 Then

                    UsbBaudEinstellen(4800)

                ElseIf baudrate = 38400 Then

                    UsbBaudEinstellen(38400)

                ElseIf baudrate = 115200 Then

                    UsbBaudEinstellen(115200)

                End If

                ' Both the receive and the transmit buffer are emptied so leftover bytes cannot be
                ' taken for the reply to this command.
                status = HidUart_FlushBuffers(intdeviceID, True, True)

                ' Each pass sends the command and the twelve digits again; i counts the passes, at
                ' most two, and a parsed clock reply ends them early.
                Do

                    response = ""
                    ' Thirteen single-byte writes in fixed order: the command byte, then the
                    ' digits of day, month, year, hour, minute and second.
                    status = HidUart_Write(intdeviceID, sendCMD, 1, bytes) 'send CMD
                    status = HidUart_Write(intdeviceID, bytyear, 1, bytes) 'year
                    status = HidUart_Write(intdeviceID, bytmonth, 1, bytes) ' month
                    status = HidUart_Write(intdeviceID, bytday, 1, bytes) ' day
                    status = HidUart_Write(intdeviceID, bythour, 1, bytes) ' hour
                    status = HidUart_Write(intdeviceID, bytminute, 1, bytes) ' minute
                    status = HidUart_Write(intdeviceID, bytsecond, 1, bytes) ' second
                    status = HidUart_Write(intdeviceID, bytstuff0, 1, bytes) ' stuff
                    status = HidUart_Write(intdeviceID, bytstuff1, 1, bytes) ' stuff
                    status = HidUart_Write(intdeviceID, bytstuff2, 1, bytes) ' stuff
                    status = HidUart_Write(intdeviceID, bytRESERVE, 1, bytes) ' stuff
                    status = HidUart_Write(intdeviceID, bytstuff3, 1, bytes) ' stuff
                    status = HidUart_Write(intdeviceID, bytstuff4, 1, bytes) ' stuff

                    Do
                        ' Each round reads fifteen single bytes into the shared fields.
                        status = HidUart_Read(intdeviceID, readBuffer, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer1, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer2, 1, bytes)
                        status = HidUart_Read(intdeviceID, readBuffer3, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer4, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer5, 1, bytes)
                        status = HidUart_Read(intdeviceID, readBuffer6, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer7, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer8, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer9, 1, bytes)
                        status = HidUart_Read(intdeviceID, readBuffer10, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer11, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer12, 1, bytes)
                        status = HidUart_Read(intdeviceID, readBuffer13, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer14, 1, bytes)

                        ' ready holds the first byte of the round and zeichen1 to zeichen14 the
                        ' rest; all are appended to response in the order read, so a reply split
                        ' over rounds can still be matched.
                        ready = Convert.ToChar(readBuffer)
                        zeichen1 = Convert.ToChar(readbuffer1)
                        zeichen2 = Convert.ToChar(readbuffer2)
                        zeichen3 = Convert.ToChar(readBuffer3)
                        zeichen4 = Convert.ToChar(readbuffer4)
                        zeichen5 = Convert.ToChar(readbuffer5)
                        zeichen6 = Convert.ToChar(readBuffer6)
                        zeichen7 = Convert.ToChar(readbuffer7)
                        zeichen8 = Convert.ToChar(readbuffer8)
                        zeichen9 = Convert.ToChar(readbuffer9)
                        zeichen10 = Convert.ToChar(readBuffer10)
                        zeichen11 = Convert.ToChar(readbuffer11)
                        zeichen12 = Convert.ToChar(readbuffer12)
                        zeichen13 = Convert.ToChar(readBuffer13)
                        zeichen14 = Convert.ToChar(readbuffer14)

                        response = "" & response & ready & zeichen1 & zeichen2 & zeichen3 & zeichen4 & zeichen5 & zeichen6 & zeichen7 & zeichen8 & zeichen9 & zeichen10 & zeichen11 & zeichen12 & zeichen13 & zeichen14



                        ' The device's answer is located by the letter "R", which is followed by
                        ' the twelve clock digits.
                        dummy = response.IndexOf("R")

                        ' The length test makes sure the digits after "R" exist before Substring
                        ' reads them; with "R" at index 1 the reply must be at least 18 characters
                        ' long.
                        If dummy > -1 And response.Length > dummy + 16 Then

                            ' The digits are rebuilt as "dd.MM.yy HH:mm:ss" and parsed by CDate
                            ' under the current culture; a parse failure lands in the outer Catch
                            ' as "Clock-Error".
                            zeit2 = CDate(response.Substring(dummy + 1, 2) & "." & response.Substring(dummy + 3, 2) & "." & response.Substring(dummy + 5, 2) & " " & response.Substring(dummy + 7, 2) & ":" & response.Substring(dummy + 9, 2) & ":" & response.Substring(dummy + 11, 2))

                            ' The device's own time is shown after resource text 399, and setting
                            ' bool ends both loops.
                            ReadResult.AppendText(Chr(13) & Chr(10) & PellaRix.res.Read_ResX(PellaRix.language, 399) & " " & zeit2 & Chr(13) & Chr(10))



                            bool = True

                        End If


                        ' Short pause between read rounds; z counts the rounds and is checked
                        ' together with the 200-character cap on response in the loop condition.
                        System.Threading.Thread.Sleep(5)
                        z = z + 1

                    Loop Until bool = True Or response.Length > 200 Or z = 1

                    i = i + 1

                Loop Until i = 2 Or bool = True

                ' Two passes without a parsed reply report failure; any other exit reports
                ' success.
                If i = 2 And bool = False Then
                    ReadResult.AppendText("Could NOT set new date set")
                Else
                    ReadResult.AppendText("new date set")

                End If

                ' Runs the verbzu delegate on the form's thread once the USB exchange is over.
                Me.Invoke(CType(verbzu, MethodInvoker))

            End If


            ' datum, stunde, minute and sekunde were assigned only inside the USB branch above, so
            ' this branch always failed at datum.Remove; they are filled here as well.
            If boolrs232 = True Then
                ' The serial branch formats the time with explicit two-digit patterns, so stunde,
                ' minute and sekunde need no padding.
                zeit = (System.DateTime.Now)
                datum = zeit.ToString("dd.MM.yyyy HH:mm:ss")
                stunde = zeit.ToString("HH")
                minute = zeit.ToString("mm")
                sekunde = zeit.ToString("ss")
                Try 'clock
                    ' The port is configured from the combo boxes only when it is closed; an open
                    ' port keeps its current rate and name.
                    If SerialPort1.IsOpen = False Then 'clock
                        baudrate = cboBR.Text
                        port = cboPorts.Text

                        SerialPort1.BaudRate = baudrate
                        SerialPort1.PortName = port

                        SerialPort1.Open()
                    End If

                    ' Worked on "dd.MM.yyyy HH:mm:ss" (19 characters): Remove(10, 9) drops "
                    ' HH:mm:ss", leaving "dd.MM.yyyy", and the next three calls reduce that to
                    ' "ddMMyy" exactly as in the USB branch.
                    datum = datum.Remove(10, 9)
                    datum = datum.Remove(2, 1)
                    datum = datum.Remove(4, 1)
                    datum = datum.Remove(4, 2)

                    ' The command is "T" plus twelve digits, 13 characters in all, for example "T"
                    ' & "ddMMyy" & "14" & "30" & "05".
                    result = "T" & datum & stunde & minute & sekunde
                    SerialPort1.Write(result)

                    Try
                        Do
                            ' ReadLine blocks until a full line arrives or 1000 ms pass; a timeout
                            ' raises TimeoutException, caught into timeouts below.
                            SerialPort1.ReadTimeout = 1000
                            antwort = SerialPort1.ReadLine()
                            SerialPort1.ReadTimeout = 1000

                            ' Success is accepted only with "R" as the second character of the
                            ' line; then the port is closed and the clock controls are hidden. The
                            ' loop itself ends on "R" at any position.
                            If antwort.IndexOf("R") = 1 Then
                                ReadResult.AppendText("new date set")
                                System.Windows.Forms.MessageBox.Show("new date set", "Clock")
                                Label1.Visible = False
                                btnset.Visible = False
                                SerialPort1.Close()
                            End If

                        Loop Until (antwort.IndexOf("R") > -1)
                    Catch timeouts
                        ' A timeout shows resource text 345 and closes the port; any other error
                        ' in the serial exchange goes to the outer Catch exp, which does the same
                        ' without a caption.
                        System.Windows.Forms.MessageBox.Show(PellaRix.res.Read_ResX(PellaRix.language, 345), "Clock")
                        SerialPort1.Close()

                    End Try
                Catch exp
                    System.Windows.Forms.MessageBox.Show(PellaRix.res.Read_ResX(PellaRix.language, 345))
                    SerialPort1.Close()
                End Try
            End If

        Catch ex As Exception

            ' Errors from the USB branch, a failed CDate parse among them, end here with the
            ' exception message appended.
            System.Windows.Forms.MessageBox.Show("Clock-Error" & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Builds a 19-byte settings record from the radio buttons, sends it over USB and waits for an
    ''' answer containing "S" or "P"; if cbmessungstarten is ticked, one more byte then starts the
    ''' measurement mode chosen with rbmittel, rbdatenlogger or rbmaximum. Each required option
    ''' group must have a selection, or the group turns red, a message is shown and nothing is sent.
    ''' </summary>
    Private Sub btnkalib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnkalib.Click

        Dim factoryBuffer(18) As Byte
        factoryBuffer(0) = &H57
        factoryBuffer(1) = &H30
        factoryBuffer(2) = &H30
        factoryBuffer(3) = &H30
        factoryBuffer(4) = &H30
        factoryBuffer(5) = &H30
        factoryBuffer(6) = &H30
        factoryBuffer(7) = &H30
        factoryBuffer(8) = &H30
        factoryBuffer(9) = &H30
        factoryBuffer(10) = &H31
        factoryBuffer(11) = &H30
        factoryBuffer(12) = &H31
        factoryBuffer(13) = &H30
        factoryBuffer(14) = &H31
        factoryBuffer(15) = &H30
        factoryBuffer(16) = &H31
        factoryBuffer(17) = &H30
        factoryBuffer(18) = &H30

        Dim schreibeBufferdummy(18) As Byte
        schreibeBufferdummy(0) = &H57
        schreibeBufferdummy(1) = &H30
        schreibeBufferdummy(2) = &H30
        schreibeBufferdummy(3) = &H30
        schreibeBufferdummy(4) = &H30
        schreibeBufferdummy(5) = &H30
        schreibeBufferdummy(6) = &H30
        schreibeBufferdummy(7) = &H30
        schreibeBufferdummy(8) = &H30
        schreibeBufferdummy(9) = &H30
        schreibeBufferdummy(10) = &H31
        schreibeBufferdummy(11) = &H30
        schreibeBufferdummy(12) = &H31
        schreibeBufferdummy(13) = &H30
        schreibeBufferdummy(14) = &H31
        schreibeBufferdummy(15) = &H30
        schreibeBufferdummy(16) = &H31
        schreibeBufferdummy(17) = &H30
        schreibeBufferdummy(18) = &H30

        ' Record fields in send order: d0 to d9, then Sleep, Cell, Temp, the two Unit bytes, the
        ' two Intervall bytes and the two Auto bytes; the defaults here are overwritten by the
        ' radio buttons below.
        Dim d0, d1, d2, d3, d4, d5, d6, d7, d8, d9, Sleep, Cell, Temp, Unit0, Unit1, Intervall0, Intervall1, Auto0, Auto1 As Byte
        d0 = &H57
        d1 = &H30
        d2 = &H30
        d3 = &H30
        d4 = &H30
        d5 = &H30
        d6 = &H30
        d7 = &H30
        d8 = &H30
        d9 = &H30
        Sleep = &H31
        Cell = &H30
        Temp = &H31
        Unit0 = &H30
        Unit1 = &H31
        Intervall0 = &H30
        Intervall1 = &H31
        Auto0 = &H30
        Auto1 = &H30

        Dim j2 As Integer = 0
        Dim i2 As Integer = 0

        Dim resulta As String
        Dim response As String
        Dim transmit As Byte = &H44

        Dim zeichen As String
        Dim exp As Exception
        Dim bool As Boolean = False
        Dim farbe As Color

        ' Cell gets the same value in every cell-type branch; only Temp tells the three cell types
        ' apart.
        If rbmono.Checked = True Then
            grpcelltype.BackColor = System.Drawing.Color.LightGray
            Cell = &H30
            Temp = &H30
        ElseIf rbpoly.Checked = True Then
            grpcelltype.BackColor = System.Drawing.Color.LightGray
            Cell = &H30
            Temp = &H31
        ElseIf rbamorph.Checked = True Then
            grpcelltype.BackColor = System.Drawing.Color.LightGray
            Cell = &H30
            Temp = &H32
        Else
            grpcelltype.BackColor = System.Drawing.Color.Red
            System.Windows.Forms.MessageBox.Show(PellaRix.res.Read_ResX(PellaRix.language, 487))
            Exit Sub
        End If


        ' Celsius and Fahrenheit differ only in Unit1.
        If rbC.Checked = True Then
            grptemp.BackColor = System.Drawing.Color.LightGray
            Unit0 = &H30
            Unit1 = &H30
        ElseIf rbF.Checked = True Then
            grptemp.BackColor = System.Drawing.Color.LightGray
            Unit0 = &H30
            Unit1 = &H31
        Else
            grptemp.BackColor = System.Drawing.Color.Red
            System.Windows.Forms.MessageBox.Show(PellaRix.res.Read_ResX(PellaRix.language, 465))
            Exit Sub
        End If

        ' The four interval buttons change only Intervall1, each to its own value.
        If rb1min.Checked = True Then
            grpintervall.BackColor = System.Drawing.Color.LightGray
            Intervall0 = &H30
            Intervall1 = &H32
        ElseIf rb10sec.Checked = True Then
            grpintervall.BackColor = System.Drawing.Color.LightGray
            Intervall0 = &H30
            Intervall1 = &H33
        ElseIf rb6min.Checked = True Then
            grpintervall.BackColor = System.Drawing.Color.LightGray
            Intervall0 = &H30
            Intervall1 = &H31
        ElseIf rb1h.Checked = True Then
            grpintervall.BackColor = System.Drawing.Color.LightGray
            Intervall0 = &H30
            Intervall1 = &H30
        Else
            grpintervall.BackColor = System.Drawing.Color.Red
            System.Windows.Forms.MessageBox.Show(PellaRix.res.Read_ResX(PellaRix.language, 488))
            Exit Sub
        End If

        ' Auto needs no explicit choice: anything other than rbAutoON sends the off value.
        If rbAutoON.Checked = True Then
            Auto0 = &H30
            Auto1 = &H31
        Else
            Auto0 = &H30
            Auto1 = &H30
        End If

        ' transmit is written only later, when the measurement is to be started, yet a mode must
        ' be chosen even when it is not.
        If rbmittel.Checked = True Then
            transmit = &H41
        ElseIf rbdatenlogger.Checked = True Then
            transmit = &H53
        ElseIf rbmaximum.Checked = True Then
            transmit = &H48
        Else
            System.Windows.Forms.MessageBox.Show(PellaRix.res.Read_ResX(PellaRix.language, 466))
            Exit Sub
        End If

        Try

            ' Only the USB connection is handled here; with boolusb false nothing is sent.
            If boolusb = True Then
                VerbindungErstellen()

                baudrate = cboBR.SelectedValue

                If baudrate = 4800 Then

                    UsbBaudEinstellen(4800)

                ElseIf baudrate = 38400 Then

                    UsbBaudEinstellen(38400)

                ElseIf baudrate = 115200 Then

                    UsbBaudEinstellen(115200)

                End If
                ' Sets 200 ms read and write timeouts on the bridge before the exchange.
                status = HidUart_SetTimeouts(intdeviceID, 200, 200)
                status = HidUart_FlushBuffers(intdeviceID, True, True)

                status = HidUart_FlushBuffers(intdeviceID, True, True)

                ' Each attempt sends the full 19-byte record and then reads the reply; i2 counts
                ' the attempts, at most three.
                Do
                    status = HidUart_Write(intdeviceID, d0, 1, bytes)
                    status = HidUart_Write(intdeviceID, d1, 1, bytes)
                    status = HidUart_Write(intdeviceID, d2, 1, bytes)
                    status = HidUart_Write(intdeviceID, d3, 1, bytes)
                    status = HidUart_Write(intdeviceID, d4, 1, bytes)
                    status = HidUart_Write(intdeviceID, d5, 1, bytes)
                    status = HidUart_Write(intdeviceID, d6, 1, bytes)
                    status = HidUart_Write(intdeviceID, d7, 1, bytes)
                    status = HidUart_Write(intdeviceID, d8, 1, bytes)
                    status = HidUart_Write(intdeviceID, d9, 1, bytes)
                    status = HidUart_Write(intdeviceID, Sleep, 1, bytes)
                    status = HidUart_Write(intdeviceID, Cell, 1, bytes)
                    status = HidUart_Write(intdeviceID, Temp, 1, bytes)
                    status = HidUart_Write(intdeviceID, Unit0, 1, bytes)
                    status = HidUart_Write(intdeviceID, Unit1, 1, bytes)
                    status = HidUart_Write(intdeviceID, Intervall0, 1, bytes)
                    status = HidUart_Write(intdeviceID, Intervall1, 1, bytes)
                    status = HidUart_Write(intdeviceID, Auto0, 1, bytes)
                    status = HidUart_Write(intdeviceID, Auto1, 1, bytes)

                    resulta = "" & resulta & d0 & d1 & d2 & d3 & d4 & d5 & d6 & d7 & d8 & d9 & Sleep & Cell & Temp & Unit0 & Unit1 & Intervall0 & Intervall1 & Auto0 & Auto1


                    ' Each round reads fifteen single bytes into the shared fields and appends
                    ' them to response; rounds stop once "S" or "P" appears or j2 reaches 3.
                    Do


                        status = HidUart_Read(intdeviceID, readBuffer, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer1, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer2, 1, bytes)
                        status = HidUart_Read(intdeviceID, readBuffer3, 1, bytes)

                        status = HidUart_Read(intdeviceID, readbuffer4, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer5, 1, bytes)
                        status = HidUart_Read(intdeviceID, readBuffer6, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer7, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer8, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer9, 1, bytes)
                        status = HidUart_Read(intdeviceID, readBuffer10, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer11, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer12, 1, bytes)
                        status = HidUart_Read(intdeviceID, readBuffer13, 1, bytes)
                        status = HidUart_Read(intdeviceID, readbuffer14, 1, bytes)


                        zeichen = Convert.ToChar(readBuffer)
                        zeichen1 = Convert.ToChar(readbuffer1)
                        zeichen2 = Convert.ToChar(readbuffer2)
                        zeichen3 = Convert.ToChar(readBuffer3)
                        zeichen4 = Convert.ToChar(readbuffer4)
                        zeichen5 = Convert.ToChar(readbuffer5)
                        zeichen6 = Convert.ToChar(readBuffer6)
                        zeichen7 = Convert.ToChar(readbuffer7)
                        zeichen8 = Convert.ToChar(readbuffer8)
                        zeichen9 = Convert.ToChar(readbuffer9)
                        zeichen10 = Convert.ToChar(readBuffer10)
                        zeichen11 = Convert.ToChar(readbuffer11)
                        zeichen12 = Convert.ToChar(readbuffer12)
                        zeichen13 = Convert.ToChar(readBuffer13)
                        zeichen14 = Convert.ToChar(readbuffer14)

                        response = "" & response & zeichen & zeichen1 & zeichen2 & zeichen3 & zeichen4 & zeichen5 & zeichen6 & zeichen7 & zeichen8 & zeichen9 & zeichen10 & zeichen11 & zeichen12 & zeichen13 & zeichen14

                        j2 = j2 + 1

                    Loop Until response.IndexOf("S") > -1 Or response.IndexOf("P") > -1 Or j2 >= 3

                    ' Because And binds tighter than Or, this test reads as an "S" anywhere in
                    ' response, or a "P" together with j2 above 3.
                    If response.IndexOf("S") > -1 Or response.IndexOf("P") > -1 And j2 > 3 Then

                        ' With cbmessungstarten ticked the mode byte follows the accepted record
                        ' and message 467 is shown, otherwise message 468; either way bool ends
                        ' the attempts.
                        If cbmessungstarten.Checked = True Then

                            bool = True
                            status = HidUart_Write(intdeviceID, transmit, 1, bytes)
                            System.Windows.Forms.MessageBox.Show(PellaRix.res.Read_ResX(PellaRix.language, 467))
                        Else
                            bool = True
                            System.Windows.Forms.MessageBox.Show(PellaRix.res.Read_ResX(PellaRix.language, 468))
                        End If

                    End If

                    System.Threading.Thread.Sleep(5)

                    i2 = i2 + 1

                Loop Until bool = True Or i2 >= 3

                ' Three attempts without acceptance report the failure in ReadResult.
                If bool = False And i2 = 3 Then
                    ReadResult.AppendText(Chr(13) & Chr(10) & "Could NOT set values!")
                End If


                Me.Invoke(CType(verbzu, MethodInvoker))

            End If
            ' This call runs whatever the connection type, so after a USB exchange it follows the
            ' one just above.
            Me.Invoke(CType(verbzu, MethodInvoker))
        Catch ex As Exception
            ' Any exception, including from VerbindungErstellen or the HID calls, shows resource
            ' text 345.
            System.Windows.Forms.MessageBox.Show(PellaRix.res.Read_ResX(PellaRix.language, 345))
        End Try

    End Sub

    ''' <summary>
    ''' Uhr des MelteVo lesen: "R" senden, die Antwort "#R" + ddMMyyHHmmss lesen und die Uhrzeit
    ''' wie btnset anzeigen; über USB wie über die serielle Schnittstelle.
    ''' </summary>
    Private Sub btnreadclock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnreadclock.Click
        Dim sendCMD As Byte = &H52 ' R
        Dim response As String = ""
        Dim antwort As String
        Dim dummy As Integer = -1
        Dim z As Integer = 0
        Dim zeit2 As DateTime

        Try
            If boolusb = True Then
                VerbindungErstellen()
                ' cboBR.Text is converted implicitly and passed straight to UsbBaudEinstellen,
                ' without the three-rate check btnset uses.
                baudrate = cboBR.Text
                UsbBaudEinstellen(baudrate)
                ' 500 ms read and write timeouts on the bridge for this exchange.
                status = HidUart_SetTimeouts(intdeviceID, 500, 500)
                status = HidUart_FlushBuffers(intdeviceID, True, True)
                ' The single command byte is sent after the flush, so the reply starts in an empty
                ' receive buffer.
                status = HidUart_Write(intdeviceID, sendCMD, 1, bytes) 'send CMD

                ' Byte für Byte lesen, bis "R" und die 12 Ziffern danach da sind.
                Do
                    ' readBuffer is cleared before each read, and only a read reporting one byte
                    ' adds a character to response.
                    readBuffer = &H0
                    status = HidUart_Read(intdeviceID, readBuffer, 1, bytes)
                    If bytes = 1 Then
                        response = response & Convert.ToChar(readBuffer)
                    End If
                    dummy = response.IndexOf("R")
                    ' The loop stops once "R" is followed by twelve characters, when the read
                    ' status equals 18, or after 40 reads, which bounds the wait.
                    z = z + 1
                Loop Until (dummy > -1 And response.Length > dummy + 12) Or status = 18 Or z >= 40

                ' For "#R" plus twelve digits the reply has 14 characters, dummy is 1 and 14 > 13
                ' holds, so the substrings cover indices 2 to 13.
                If dummy > -1 And response.Length > dummy + 12 Then
                    zeit2 = CDate(response.Substring(dummy + 1, 2) & "." & response.Substring(dummy + 3, 2) & "." & response.Substring(dummy + 5, 2) & " " & response.Substring(dummy + 7, 2) & ":" & response.Substring(dummy + 9, 2) & ":" & response.Substring(dummy + 11, 2))
                    ReadResult.AppendText(Chr(13) & Chr(10) & PellaRix.res.Read_ResX(PellaRix.language, 399) & " " & zeit2 & Chr(13) & Chr(10))
                Else
                    ' No complete reply within the read limit shows text 345 in ReadResult rather
                    ' than in a message box.
                    ReadResult.AppendText(Chr(13) & Chr(10) & PellaRix.res.Read_ResX(PellaRix.language, 345))
                End If

                ' Runs the verbzu delegate on the form's thread after the USB read.
                Me.Invoke(CType(verbzu, MethodInvoker))
            End If

            If boolrs232 = True Then
                ' As in btnset, rate and port name come from the combo boxes only when the port is
                ' closed.
                If SerialPort1.IsOpen = False Then
                    baudrate = cboBR.Text
                    port = cboPorts.Text
                    SerialPort1.BaudRate = baudrate
                    SerialPort1.PortName = port
                    SerialPort1.Open()
                End If
                ' Over the serial line the command is just the text "R".
                SerialPort1.Write("R")
                Do
                    ' Ohne Antwort wirft ReadLine nach 1000 ms; das Catch unten meldet 345.
                    SerialPort1.ReadTimeout = 1000
                    antwort = SerialPort1.ReadLine()
                Loop Until antwort.IndexOf("R") = 1 And antwort.Length > 13

                ' The line must have "R" at index 1 and at least 14 characters, so positions 2 to
                ' 13 hold ddMMyyHHmmss; they are rebuilt into "dd.MM.yy HH:mm:ss" for CDate.
                zeit2 = CDate(antwort.Substring(2, 2) & "." & antwort.Substring(4, 2) & "." & antwort.Substring(6, 2) & " " & antwort.Substring(8, 2) & ":" & antwort.Substring(10, 2) & ":" & antwort.Substring(12, 2))
                ReadResult.AppendText(Chr(13) & Chr(10) & PellaRix.res.Read_ResX(PellaRix.language, 399) & " " & zeit2 & Chr(13) & Chr(10))
                ' The port is closed after a successful read.
                SerialPort1.Close()
            End If

        Catch ex As Exception
            ' The Catch closes SerialPort1 whichever connection was used, then reports text 345.
            SerialPort1.Close()
            System.Windows.Forms.MessageBox.Show(PellaRix.res.Read_ResX(PellaRix.language, 345), "Clock")
        End Try
    End Sub

    ''' <summary>
    ''' Selecting automatic mode shows resource text 469 as a notice; clearing it shows nothing.
    ''' </summary>
    Private Sub rbAutoON_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAutoON.CheckedChanged
        If rbAutoON.Checked = True Then
            System.Windows.Forms.MessageBox.Show(PellaRix.res.Read_ResX(PellaRix.language, 469))
        End If
    End Sub


End Class
