' Reads a device's byte stream through HidUart_Read in blocks of 40 single-byte reads and appends
' each block, as characters, to the writer sw. Marker bytes drive the loop: a byte 83 sets the
' shared flag boolweiter, which enables recording. Bytes 76 or 86, the pair 35 then 69, or a char
' 2 followed by "E" end it. If no 83 arrives within seven blocks, the UI shows a message from
' res.Read_ResX and the delegate verbzu is invoked. Timer1 closes sw after ten ticks if count is
' still 0, and findeS and findeE test single bytes, with findeE keeping the previous byte between
' calls.
Imports System.Runtime.InteropServices
Partial Public Class SLMRead
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each pass of the Do loop fetches one 40-byte block. The loop repeats while weiter is True,
    ''' so a stop condition found in a block still lets that block be written before the loop exits.
    ''' Control updates go through Me.Invoke so they run on the form's UI thread. Any exception in
    ''' the body is swallowed by the outer Catch, which ends the method without the close steps
    ''' after the loop.
    ''' </summary>
    Public Sub leseThread()
        Try
            ' i counts passes (blocks) and is used only for the seven-block limit on waiting for
            ' the byte 83.
            Dim i As Integer = 0
            Dim weiter As Boolean
            weiter = True
            Do
                ' Clearing every buffer at the start of a pass means a value from the previous
                ' block cannot be matched by the checks below unless a read of this pass writes it
                ' again.
                readBuffer = 0
                readbuffer1 = 0
                readbuffer2 = 0
                readBuffer3 = 0
                readbuffer4 = 0
                readbuffer5 = 0
                readBuffer6 = 0
                readbuffer7 = 0
                readbuffer8 = 0
                readbuffer9 = 0
                readBuffer10 = 0
                readbuffer11 = 0
                readbuffer12 = 0
                readBuffer13 = 0
                readbuffer14 = 0
                readbuffer15 = 0
                readBuffer16 = 0
                readbuffer17 = 0
                readbuffer18 = 0
                readbuffer19 = 0
                readBuffer20 = 0
                readbuffer21 = 0
                readbuffer22 = 0
                readBuffer23 = 0
                readbuffer24 = 0
                readbuffer25 = 0
                readBuffer26 = 0
                readbuffer27 = 0
                readbuffer28 = 0
                readbuffer29 = 0
                readBuffer30 = 0
                readbuffer31 = 0
                readbuffer32 = 0
                readBuffer33 = 0
                readbuffer34 = 0
                readbuffer35 = 0
                readBuffer36 = 0
                readbuffer37 = 0
                readbuffer38 = 0
                readbuffer39 = 0
                ' i is incremented before the reads, so after the seventh pass i is 7 and the
                ' limit test below can fire.
                i = i + 1
                ' Forty separate one-byte reads, one into each buffer field, in a fixed order;
                ' buffer position in the block matches this order. status is overwritten by each
                ' call, so only the result of the last read reaches the check below.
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
                status = HidUart_Read(intdeviceID, readbuffer15, 1, bytes)
                status = HidUart_Read(intdeviceID, readBuffer16, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer17, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer18, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer19, 1, bytes)
                status = HidUart_Read(intdeviceID, readBuffer20, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer21, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer22, 1, bytes)
                status = HidUart_Read(intdeviceID, readBuffer23, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer24, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer25, 1, bytes)
                status = HidUart_Read(intdeviceID, readBuffer26, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer27, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer28, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer29, 1, bytes)
                status = HidUart_Read(intdeviceID, readBuffer30, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer31, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer32, 1, bytes)
                status = HidUart_Read(intdeviceID, readBuffer33, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer34, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer35, 1, bytes)
                status = HidUart_Read(intdeviceID, readBuffer36, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer37, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer38, 1, bytes)
                status = HidUart_Read(intdeviceID, readbuffer39, 1, bytes)


                ' A status of 18 ends the loop after this pass; the bytes already read are still
                ' checked and written first.
                If status = 18 Then
                    weiter = False
                End If

                ' A byte 83 anywhere in the block turns recording on. boolweiter is a field and is
                ' not reset here, so once set it stays True for all later passes.
                If readBuffer = 83 Or _
                readbuffer1 = 83 Or _
                readbuffer2 = 83 Or _
                readBuffer3 = 83 Or _
                readbuffer4 = 83 Or _
                readbuffer5 = 83 Or _
                readBuffer6 = 83 Or _
                readbuffer7 = 83 Or _
                readbuffer8 = 83 Or _
                readbuffer9 = 83 Or _
                readBuffer10 = 83 Or _
                readbuffer11 = 83 Or _
                readbuffer12 = 83 Or _
                readBuffer13 = 83 Or _
                readbuffer14 = 83 Or _
                readbuffer15 = 83 Or _
                readBuffer16 = 83 Or _
                readbuffer17 = 83 Or _
                readbuffer18 = 83 Or _
                readbuffer19 = 83 Or _
                readBuffer20 = 83 Or _
                readbuffer21 = 83 Or _
                readbuffer22 = 83 Or _
                readBuffer23 = 83 Or _
                readbuffer24 = 83 Or _
                readbuffer25 = 83 Or _
                readBuffer26 = 83 Or _
                readbuffer27 = 83 Or _
                readbuffer28 = 83 Or _
                readbuffer29 = 83 Or _
                readBuffer30 = 83 Or _
                readbuffer31 = 83 Or _
                readbuffer32 = 83 Or _
                readBuffer33 = 83 Or _
                readbuffer34 = 83 Or _
                readbuffer35 = 83 Or _
                readBuffer36 = 83 Or _
                readbuffer37 = 83 Or _
                readbuffer38 = 83 Or _
                readbuffer39 = 83 Then
                    boolweiter = True
                End If

                ' Worked example: if the first seven blocks (280 reads) contain no 83, then i = 7
                ' and boolweiter is False, so the method gives up.
                If i >= 7 And Not boolweiter Then
                    ' The lambda sets the Bold font, the text and then the Regular font, all in
                    ' one UI-thread call.
                    Me.Invoke(New MethodInvoker(Sub()
                        ReadResult.Font = New Drawing.Font("Arial", 10, FontStyle.Bold)
                        ReadResult.Text = res.Read_ResX(language, 456)
                        ReadResult.Font = New Drawing.Font("Arial", 10, FontStyle.Regular)
                    End Sub))
                    ' verbzu is invoked on the UI thread after the message. Exit Sub returns at
                    ' once, so sw.Close and the threadläuft assignment after the loop do not run
                    ' on this path.
                    Me.Invoke(verbzu)
                    Exit Sub
                End If
                ' Only blocks seen while recording is on are tested for stop markers and written
                ' to sw and txtlese; earlier blocks are discarded.
                If boolweiter Then
                    ' Any byte 76 or 86 in the block ends the loop after this block is written.
                    ' The conditions are not grouped by value, but since they are all joined by Or
                    ' the order does not change the result.
                    If readBuffer = 76 Or _
                     readbuffer1 = 76 Or _
                     readbuffer2 = 76 Or _
                     readBuffer3 = 76 Or _
                     readbuffer4 = 76 Or _
                     readbuffer5 = 76 Or _
                     readBuffer6 = 76 Or _
                     readbuffer7 = 76 Or _
                     readbuffer8 = 76 Or _
                     readbuffer9 = 76 Or _
                     readBuffer10 = 76 Or _
                     readbuffer11 = 76 Or _
                     readbuffer12 = 76 Or _
                     readBuffer13 = 76 Or _
                     readbuffer14 = 76 Or _
                     readbuffer15 = 76 Or _
                     readBuffer16 = 76 Or _
                     readbuffer17 = 76 Or _
                     readbuffer18 = 76 Or _
                     readbuffer19 = 76 Or _
                     readBuffer20 = 76 Or _
                     readbuffer21 = 76 Or _
                     readbuffer22 = 76 Or _
                     readBuffer23 = 76 Or _
                     readbuffer24 = 76 Or _
                     readbuffer25 = 76 Or _
                     readBuffer26 = 76 Or _
                     readbuffer27 = 76 Or _
                     readbuffer28 = 76 Or _
                     readbuffer29 = 76 Or _
                     readBuffer30 = 76 Or _
                     readBuffer = 86 Or _
                     readbuffer31 = 76 Or _
                     readbuffer32 = 76 Or _
                     readBuffer33 = 76 Or _
                     readbuffer34 = 76 Or _
                     readbuffer35 = 76 Or _
                     readBuffer36 = 76 Or _
                     readbuffer37 = 76 Or _
                     readbuffer38 = 76 Or _
                     readbuffer39 = 76 Or _
                      readbuffer1 = 86 Or _
                     readbuffer2 = 86 Or _
                     readBuffer3 = 86 Or _
                     readbuffer4 = 86 Or _
                     readbuffer5 = 86 Or _
                     readBuffer6 = 86 Or _
                     readbuffer7 = 86 Or _
                     readbuffer8 = 86 Or _
                     readbuffer9 = 86 Or _
                     readBuffer10 = 86 Or _
                     readbuffer11 = 86 Or _
                     readbuffer12 = 86 Or _
                     readBuffer13 = 86 Or _
                     readbuffer14 = 86 Or _
                     readbuffer15 = 86 Or _
                     readBuffer16 = 86 Or _
                     readbuffer17 = 86 Or _
                     readbuffer18 = 86 Or _
                     readbuffer19 = 86 Or _
                     readBuffer20 = 86 Or _
                     readbuffer21 = 86 Or _
                     readbuffer22 = 86 Or _
                     readBuffer23 = 86 Or _
                     readbuffer24 = 86 Or _
                     readbuffer25 = 86 Or _
                     readBuffer26 = 86 Or _
                     readbuffer27 = 86 Or _
                     readbuffer28 = 86 Or _
                     readbuffer29 = 86 Or _
                     readBuffer30 = 86 Or _
                     readbuffer31 = 86 Or _
                     readbuffer32 = 86 Or _
                     readBuffer33 = 86 Or _
                     readbuffer34 = 86 Or _
                     readbuffer35 = 86 Or _
                     readBuffer36 = 86 Or _
                     readbuffer37 = 86 Or _
                     readbuffer38 = 86 Or _
                     readbuffer39 = 86 Then
                        weiter = False
                    Else
                        ' Checks each adjacent pair in the block for 35 followed by 69. In VB And
                        ' binds tighter than Or, so each line is its own pair test. Because the
                        ' buffers are cleared each pass, a 35 at position 39 and a 69 at position
                        ' 0 of the next block do not match.
                        If readbuffer1 = 69 And readBuffer = 35 Or _
                        readbuffer2 = 69 And readbuffer1 = 35 Or _
                        readBuffer3 = 69 And readbuffer2 = 35 Or _
                        readbuffer4 = 69 And readBuffer3 = 35 Or _
                        readbuffer5 = 69 And readbuffer4 = 35 Or _
                        readBuffer6 = 69 And readbuffer5 = 35 Or _
                        readbuffer7 = 69 And readBuffer6 = 35 Or _
                        readbuffer8 = 69 And readbuffer7 = 35 Or _
                        readbuffer9 = 69 And readbuffer8 = 35 Or _
                        readBuffer10 = 69 And readbuffer9 = 35 Or _
                        readbuffer11 = 69 And readBuffer10 = 35 Or _
                        readbuffer12 = 69 And readbuffer11 = 35 Or _
                        readBuffer13 = 69 And readbuffer12 = 35 Or _
                        readbuffer14 = 69 And readBuffer13 = 35 Or _
                        readbuffer15 = 69 And readbuffer14 = 35 Or _
                        readBuffer16 = 69 And readbuffer15 = 35 Or _
                        readbuffer17 = 69 And readBuffer16 = 35 Or _
                        readbuffer18 = 69 And readbuffer17 = 35 Or _
                        readbuffer19 = 69 And readbuffer18 = 35 Or _
                        readBuffer20 = 69 And readbuffer19 = 35 Or _
                        readbuffer21 = 69 And readBuffer20 = 35 Or _
                        readbuffer22 = 69 And readbuffer21 = 35 Or _
                        readBuffer23 = 69 And readbuffer22 = 35 Or _
                        readbuffer24 = 69 And readBuffer23 = 35 Or _
                        readbuffer25 = 69 And readbuffer24 = 35 Or _
                        readBuffer26 = 69 And readbuffer25 = 35 Or _
                        readbuffer27 = 69 And readBuffer26 = 35 Or _
                        readbuffer28 = 69 And readbuffer27 = 35 Or _
                        readbuffer29 = 69 And readbuffer28 = 35 Or _
                        readBuffer30 = 69 And readbuffer29 = 35 Or _
                        readbuffer31 = 69 And readBuffer30 = 35 Or _
                        readbuffer32 = 69 And readbuffer31 = 35 Or _
                        readBuffer33 = 69 And readbuffer32 = 35 Or _
                        readbuffer34 = 69 And readBuffer33 = 35 Or _
                        readbuffer35 = 69 And readbuffer34 = 35 Or _
                        readBuffer36 = 69 And readbuffer35 = 35 Or _
                        readbuffer37 = 69 And readBuffer36 = 35 Or _
                        readbuffer38 = 69 And readbuffer37 = 35 Or _
                        readbuffer39 = 69 And readbuffer38 = 35 Then
                            weiter = False
                        End If
                    End If

                    ' Each byte becomes the char with the same code via Convert.ToChar, keeping
                    ' the block order in zeichen through zeichen39.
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
                    zeichen15 = Convert.ToChar(readbuffer15)
                    zeichen16 = Convert.ToChar(readBuffer16)
                    zeichen17 = Convert.ToChar(readbuffer17)
                    zeichen18 = Convert.ToChar(readbuffer18)
                    zeichen19 = Convert.ToChar(readbuffer19)
                    zeichen20 = Convert.ToChar(readBuffer20)
                    zeichen21 = Convert.ToChar(readbuffer21)
                    zeichen22 = Convert.ToChar(readbuffer22)
                    zeichen23 = Convert.ToChar(readBuffer23)
                    zeichen24 = Convert.ToChar(readbuffer24)
                    zeichen25 = Convert.ToChar(readbuffer25)
                    zeichen26 = Convert.ToChar(readBuffer26)
                    zeichen27 = Convert.ToChar(readbuffer27)
                    zeichen28 = Convert.ToChar(readbuffer28)
                    zeichen29 = Convert.ToChar(readbuffer29)
                    zeichen30 = Convert.ToChar(readBuffer30)
                    zeichen31 = Convert.ToChar(readbuffer31)
                    zeichen32 = Convert.ToChar(readbuffer32)
                    zeichen33 = Convert.ToChar(readBuffer33)
                    zeichen34 = Convert.ToChar(readbuffer34)
                    zeichen35 = Convert.ToChar(readbuffer35)
                    zeichen36 = Convert.ToChar(readBuffer36)
                    zeichen37 = Convert.ToChar(readbuffer37)
                    zeichen38 = Convert.ToChar(readbuffer38)
                    zeichen39 = Convert.ToChar(readbuffer39)
                    ' All 40 chars of the block are appended to sw in order, including any zero
                    ' bytes left from the clearing step.
                    sw.Write(zeichen & zeichen1 & zeichen2 & zeichen3 & zeichen4 & zeichen5 & _
                    zeichen6 & zeichen7 & zeichen8 & zeichen9 & zeichen10 & zeichen11 & _
                             zeichen12 & zeichen13 & zeichen14 & zeichen15 & zeichen16 & zeichen17 & _
                    zeichen18 & zeichen19 & zeichen20 & zeichen21 & zeichen22 & zeichen23 & _
                             zeichen24 & zeichen25 & zeichen26 & zeichen27 & zeichen28 & zeichen29 & _
                    zeichen30 & zeichen31 & zeichen32 & zeichen33 & zeichen34 & zeichen35 & _
                             zeichen36 & zeichen37 & zeichen38 & zeichen39)

                    ' The same 40-char string is kept in txtlese for the char-2 and "T" tests
                    ' below. It holds only this block, not the whole stream.
                    txtlese = zeichen & zeichen1 & zeichen2 & zeichen3 & zeichen4 & zeichen5 & _
                    zeichen6 & zeichen7 & zeichen8 & zeichen9 & zeichen10 & zeichen11 & _
                             zeichen12 & zeichen13 & zeichen14 & zeichen15 & zeichen16 & zeichen17 & _
                    zeichen18 & zeichen19 & zeichen20 & zeichen21 & zeichen22 & zeichen23 & _
                             zeichen24 & zeichen25 & zeichen26 & zeichen27 & zeichen28 & zeichen29 & _
                    zeichen30 & zeichen31 & zeichen32 & zeichen33 & zeichen34 & zeichen35 & _
                             zeichen36 & zeichen37 & zeichen38 & zeichen39

                    ' stz is the index of the first char with code 2, or -1 if none. The test is >
                    ' 0, so a char 2 at index 0 is not checked.
                    Dim stz As Integer = txtlese.IndexOf(Convert.ToChar(2))
                    If stz > 0 Then
                        ' Worked example: a char 2 at index 10 with "E" at index 11 ends the loop.
                        ' If the char 2 is at index 39, Substring(40, 1) throws
                        ' ArgumentOutOfRangeException, and the outer Catch ends the method.
                        If txtlese.Substring((stz + 1), 1).Equals("E") Then
                            weiter = False
                        End If

                    End If
                    ' Tcount rises by one per block containing at least one "T", however many
                    ' appear in that block.
                    If txtlese.IndexOf("T") >= 0 Then
                        Tcount = Tcount + 1
                    End If
                End If
            Loop While weiter
            ' Errors from closing sw or calling Thread.Abort are swallowed here, so execution
            ' still reaches the threadläuft assignment unless the outer handler takes over.
            Try
                sw.Close()
                Thread.Abort()
            Catch x As Exception

            End Try
            ' threadläuft is set only when the loop ends normally and this point is reached. It is
            ' not set on the seven-block exit or after an exception caught by the outer Catch.
            threadläuft = True
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Counts timer ticks and stops the timer once count is positive or the tenth tick passes with
    ''' count still 0.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick


        ' inttimercount is not reset here, so it keeps counting across ticks until the timer is
        ' stopped.
        inttimercount += 1

        ' The test is = 10, not >= 10, so the writer is closed only on exactly the tenth tick.
        ' Worked example: if count stays 0, ticks 1 to 9 do nothing, and tick 10 stops the timer
        ' and closes sw.
        If inttimercount = 10 And count = 0 Then
            Timer1.Stop()
            sw.Close()
        End If
        ' A positive count on any tick stops the timer without closing sw. Since that tick is
        ' checked before tick 10 fires, the close above is skipped for good.
        If count > 0 Then
            Timer1.Stop()
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the byte equals 83, the same value leseThread uses to switch
    ''' recording on. It keeps no state, so the call order does not matter.
    ''' </summary>
    Public Function findeS(ByVal element As Byte) As Boolean
        Dim esuche As Byte = 83


        If element.Equals(esuche) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Detects a byte 69 that comes after a byte 2, using einZeichernvor to hold the last byte that
    ''' was not 69. Because state persists between calls, bytes must be passed in stream order.
    ''' </summary>
    Public Function findeE(ByVal element As Byte) As Boolean
        Dim esuche As Byte = 69
        Dim davor As Byte = 2

        If element.Equals(esuche) Then
            ' Worked example: the sequence 2, 69, 69 returns False, True, True. A 69 does not
            ' update einZeichernvor, so the second 69 still sees the stored 2.
            If einZeichernvor.Equals(davor) Then
                Return True
            Else
                Return False
            End If
        Else
            ' Only non-69 bytes are stored. A different byte such as 5 between the 2 and the 69
            ' replaces the stored 2, so the next 69 returns False.
            einZeichernvor = element
            Return False
        End If

    End Function

End Class
