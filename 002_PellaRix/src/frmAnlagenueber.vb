' Reads measurement lines from a serial device, shows two values from each line and logs them. At
' load the form lists the COM ports and probes each one at 115200 baud, taking the first that
' sends a line longer than 3 characters. Start adds the chosen export extension to the path from
' the save dialog, opens the port and starts a background reader. The reader splits each line into
' Ptot and Tmes and uses Invoke to update the labels and append the reading to a CSV, text or
' Excel file on the UI thread. Stop or closing the form sets boolabbruch, which ends the reader
' loop after its current pass.
Imports System.IO.Ports
Imports System.Drawing
Imports System.Threading

Public Class frmAnlagenueber

    ''' <summary>
    ''' Port names from the scan in Form1_Load; the detected port is picked by its position in this
    ''' array.
    ''' </summary>
    Public portarray() As String
    ''' <summary>
    ''' Latest reading, written by the reader thread and read on the UI thread by labelaendern and
    ''' Dateischreiben; only Tmes gets a decimal comma, Ptot keeps the device's text.
    ''' </summary>
    Public Tmes As String
    Public Ptot As String
    ''' <summary>
    ''' Only alternates between 0 and 1 on each Start click; both branches start the same reader.
    ''' </summary>
    Public flag As Integer
    Public sw As IO.StreamWriter
    ''' <summary>
    ''' Stop signal that rslesen checks after every pass; Start clears it, Stop and FormClosed set
    ''' it.
    ''' </summary>
    Public boolabbruch As Boolean = False
    ''' <summary>
    ''' Native entry points of the HID-to-UART bridge library; Auto picks the platform string
    ''' marshalling.
    ''' </summary>
    Declare Auto Function HidUart_Reset Lib "SLABHIDtoUART.dll" (ByRef deviceNum As Integer) As Integer
    Declare Auto Function HidUart_Open Lib "SLABHIDtoUART.dll" (ByRef deviceNum As Integer, ByVal devNumber As Integer, ByVal vid As UInt16, ByVal pid As UInt16) As Integer
    Declare Auto Function HidUart_IsOpened Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByRef offen As Boolean) As Integer
    Declare Auto Function HidUart_Write Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByVal schreibeBuffer() As Byte, ByVal Byteswrite As Integer, ByRef bytes As Integer) As Integer
    Declare Auto Function HidUart_Write Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByRef schreibeBuffer As Byte, ByVal Byteswrite As Integer, ByRef bytes As Integer) As Integer
    Declare Auto Function HidUart_Read Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByRef readBuffer As Byte, ByVal Bytesread As Integer, ByRef bytes As Integer) As Integer
    Declare Auto Function HidUart_SetUartConfig Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByVal baudrate As Integer, ByVal databits As Byte, ByVal parity As Byte, ByVal stopbits As Byte, ByVal flow As Byte) As Integer
    Declare Auto Function HidUart_GetUartConfig Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByRef baudrate As Integer, ByRef databits As Byte, ByRef parity As Byte, ByRef stopbits As Byte, ByRef flow As Byte) As Integer
    Declare Auto Function HidUart_FlushBuffers Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByVal transmitt As Boolean, ByVal receive As Boolean) As Integer
    Declare Auto Function HidUart_Close Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer) As Integer
    Declare Auto Function HidUart_SetTimeouts Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByVal readtimeout As Integer, ByVal writetimeout As Integer) As Integer
    Declare Auto Function HidUart_GetString Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByVal vid As UInt16, ByVal pid As UInt16, ByRef deviceString As String, ByVal options As Integer) As Integer
    Declare Auto Function HidUart_GetNumDevices Lib "SLABHIDtoUART.dll" (ByRef deviceNum As Integer, ByRef vid As String, ByRef pid As String) As Integer
    Declare Auto Function HidUart_GetAttributes Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByVal vid As Int16, ByVal pid As UInt16, ByRef dvid As Integer, ByRef dpid As Integer, ByRef drn As Integer) As Integer
    Dim rsgelesen As String
    Public Thread As Threading.Thread
    Public Thread2 As Threading.Thread
    ''' <summary>
    ''' Output names rebuilt on each Start click from dateiname, the path chosen in btnduchsuchen,
    ''' plus the format's extension.
    ''' </summary>
    Public csvDateiname As String
    Public txtdateiname As String
    Public slddateiname As String
    Public exceldateiname As String
    Public dateiname As String

    Private Sub frmAnlagenueber_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'COM-Ports dinamisch abholen
        Dim Ports As String() = SerialPort.GetPortNames
        cbports.Items.AddRange(Ports)

    End Sub

    Private Sub btnstart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnstart.Click
        ' Closing first means the port is reopened under whatever name cbports shows now, which
        ' the user may have changed since load.
        SerialPort1.Close()
        ' File names come from dateiname and not from the text box: with dateiname "run" and CSV
        ' checked, csvDateiname is "run.csv".
        If radcsv.Checked = True Then
            txtpfad.Text = txtpfad.Text + ".csv"
            csvDateiname = dateiname + ".csv"
        End If
        If radtxt.Checked = True Then
            txtdateiname = dateiname + ".txt"
            txtpfad.Text = txtpfad.Text + ".txt"
        End If
        If radsld.Checked = True Then
            txtpfad.Text = txtpfad.Text + ".sld"
        End If
        If radexcel.Checked = True Then
            exceldateiname = dateiname + ".xls"
            txtpfad.Text = txtpfad.Text + ".xls"
        End If
        ' Nothing opens or starts unless at least one export format is checked.
        If radcsv.Checked = False And radtxt.Checked = False And radexcel.Checked = False And radsld.Checked = False Then
            MessageBox.Show("Export wurde nicht gewählt!")
        Else
            Try
                If SerialPort1.IsOpen = False Then
                    'SerialPort auswählen
                    SerialPort1.PortName = cbports.Text

                    'BaudRate einstellen
                    SerialPort1.BaudRate = 115200
                    'Port öffnen
                    SerialPort1.Open()
                End If
                ' Cleared before the thread starts; left true after an earlier Stop, it would end
                ' the new loop after its first pass.
                boolabbruch = False

                ' Both branches start rslesen on a new STA thread and disable GroupBox1 until Stop
                ' re-enables it.
                If flag = 0 Then
                    GroupBox1.Enabled = False
                    Dim leseThread As New System.Threading.Thread(AddressOf rslesen)
                    leseThread.SetApartmentState(System.Threading.ApartmentState.STA)
                    leseThread.Start()
                    flag = flag + 1
                Else 'flag=1
                    GroupBox1.Enabled = False
                    Dim leseThread2 As New System.Threading.Thread(AddressOf rslesen)
                    leseThread2.SetApartmentState(System.Threading.ApartmentState.STA)
                    leseThread2.Start()
                    flag = 0
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    Public Function rslesen() As Object
        Do
            Try
                'Variable setzen
                rsgelesen = ""

                ' Blocks until a newline arrives or, once Form1_Load has set it, the 3-second
                ' ReadTimeout expires; timeouts, a closed port and lines with too few fields all
                ' throw and are swallowed below, so the loop simply retries.
                rsgelesen = SerialPort1.ReadLine()
                ' Split() without arguments cuts at every single whitespace character, so padding
                ' runs become empty entries and the fields shift. With "A B  12.5 x 21.3", index 2
                ' is empty, so Ptot is taken from index 3.
                Dim arrMessage() As String = rsgelesen.Split()
                Ptot = arrMessage(2)
                ' The fallbacks try the padded layouts in turn: Ptot at 2 with Tmes at 4, then
                ' Ptot at 3 with Tmes at 5, then Ptot at 4 with Tmes at 6.
                If Ptot.Equals("") Then
                    Ptot = arrMessage(3)
                    If Ptot.Equals("") Then
                        Ptot = arrMessage(4)
                        Tmes = arrMessage(6)
                    Else
                        Tmes = arrMessage(5)
                    End If
                Else
                    Tmes = arrMessage(4)
                End If

                ' Turns the device's decimal point into a comma, e.g. "21.3" becomes "21,3".
                Tmes = Tmes.Replace(".", ",")


                ' Invoke runs on the UI thread and waits, so the labels and the file receive the
                ' same Ptot and Tmes pair before the next line is read.
                Invoke(UpdateLabel)
                Invoke(UpdateDatei)
            Catch ex As Exception

            End Try
        Loop Until boolabbruch = True
        ' Runs on the reader thread, so the message box is shown from that thread as well.
        SerialPort1.Close()
        MessageBox.Show("Messung beendet")
    End Function

    ''' <summary>
    ''' Delegates bound once when the form is built; rslesen hands them to Invoke.
    ''' </summary>
    Public UpdateLabel As New MethodInvoker(AddressOf labelaendern)

    Public Sub labelaendern()
        lblptot.Text = Ptot
        lbltmes.Text = Tmes
        lblptot.Refresh()
        lbltmes.Refresh()
    End Sub

    Public UpdateDatei As New MethodInvoker(AddressOf Dateischreiben)

    ''' <summary>
    ''' Second handler for the same Load event; it sets cbports.Text to the detected port.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'COM-Ports dinamisch abholen
            portarray = SerialPort.GetPortNames()

            ' i follows the position of s in portarray. With ports COM1 and COM3 and a hit on
            ' COM3, i is 1 there, becomes 2 before Exit For, and portarray(i - 1) is COM3. With no
            ' ports i stays 0, portarray(-1) throws and the message below ends the load.
            Dim i As Integer = 0
            Dim s As String
            portarray = SerialPort.GetPortNames()
            For Each s In portarray

                ' Each candidate port gets 3 seconds to send a line. The first one sending more
                ' than 3 characters is taken and left open. A port that cannot be opened or stays
                ' silent ended the whole search in the outer Catch (and one that sent a short line
                ' stayed open and blocked the rest); it is now closed and the next one tried.
                If SerialPort1.IsOpen = False Then
                    Try

                    SerialPort1.ReadTimeout = 3000
                    'SerialPort auswählen
                    SerialPort1.PortName = portarray(i)
                    'BaudRate einstellen
                    SerialPort1.BaudRate = 115200
                    'Port öffnen
                    SerialPort1.Open()

                    Dim result = SerialPort1.ReadLine()

                    If result.Length > 3 Then
                        cbports.Text = portarray(i)
                        i = i + 1
                        Exit For
                    End If
                    Catch ex As Exception
                    End Try
                    SerialPort1.Close() 'stumm: nächsten Port versuchen

                End If

                i = i + 1 'wenn ungleich, dann mach weiter
            Next

            'Anzeige des Ports, verbunden am Stick
            Try
                cbports.Text = portarray(i - 1)
            Catch ex As Exception
                MessageBox.Show("kein MelteVo gefunden!")
                Exit Sub
            End Try

            ' Alpha 100 gives the label a semi-transparent black background.
            lblptot.BackColor = System.Drawing.Color.FromArgb(100, 0, 0, 0)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnstop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnstop.Click
        ' The reader sees boolabbruch only when its current ReadLine returns or throws; it then
        ' closes the port itself and shows its own message.
        SerialPort1.Close()
        boolabbruch = True
        GroupBox1.Enabled = True
    End Sub

    ' Closed while measuring: the reader ends as with STOP.
    Private Sub frmAnlagenueber_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        boolabbruch = True
    End Sub

    ''' <summary>
    ''' Each format is checked on its own, so every checked format is written for each reading.
    ''' </summary>
    Public Sub Dateischreiben()
        Try
            If radcsv.Checked = True Then
                ' Append mode, with the file opened and closed per reading so each line reaches
                ' disk at once; Date.Now is turned into text in the current culture's format.
                sw = New IO.StreamWriter(csvDateiname, True)
                sw.WriteLine(Date.Now & ";" & Ptot & ";" & Tmes)
                sw.Close()
            End If

            If radexcel.Checked = True Then 'excel ist die export-type
                Dim oExcelApp, objWorkBook As Object
                ' Late-bound COM: each reading starts Excel, creates a new workbook holding that
                ' one row, saves it under exceldateiname and quits.
                oExcelApp = CreateObject("Excel.Application")
                objWorkBook = oExcelApp.Workbooks.Add
                ' The reading goes over the clipboard as in the table export (frmPellaRix.Export.vb);
                ' the file name belonged to SaveAs, not to Paste: with it there, nothing was pasted
                ' and the workbook was saved under Excel's default name.
                System.Windows.Forms.Clipboard.SetDataObject(Date.Now & vbTab & Ptot & vbTab & Tmes)
                objWorkBook.Worksheets(1).Range("A1").Select()
                objWorkBook.Worksheets(1).Paste()
                objWorkBook.SaveAs(exceldateiname)
                objWorkBook = Nothing
                oExcelApp.Quit()
                oExcelApp = Nothing
                GC.Collect()
                ' Replaces the clipboard content with an empty data object so the reading does not
                ' stay there.
                System.Windows.Forms.Clipboard.SetDataObject(New System.Windows.Forms.DataObject())
            End If

            If radtxt.Checked = True Then
                sw = New IO.StreamWriter(txtdateiname, True)
                sw.WriteLine(Date.Now & vbTab & Ptot & vbTab & Tmes)
                sw.Close()
            End If
        Catch
            MessageBox.Show("Fehler beim Schreiben")
        End Try
    End Sub

    Private Sub btnduchsuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnduchsuchen.Click

        Try
            With SaveFileDialog1

                'Set default parameter
                .Title = "Tabelle speichern"
                .InitialDirectory = .RestoreDirectory
                .RestoreDirectory = True
                .Filter = "Alle Dateien(*.*)|*.*)"
                .CheckFileExists = False
                .CheckPathExists = True
                .DefaultExt = ""
                .AddExtension = True

                'Open dialog box
                If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                    ' Cancelling leaves dateiname as it was.
                    MsgBox("Vorgang abgebrochen")
                    Exit Sub
                End If

                ' Stored without an extension; btnstart adds one per export format.
                dateiname = .FileName
                txtpfad.Text = .FileName 'Filename and path

            End With
        Catch ex As Exception
            MessageBox.Show("Fehler Save as...")
        End Try
    End Sub


    Private Sub frmAnlagenueber_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Move
    End Sub

End Class
