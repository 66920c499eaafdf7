' Reads measurements from a device over a serial port or USB and sets up the reading form. The
' start button calls starter, which checks the shared flags boolrs232 and boolusb and then takes
' the RS232 path or the USB path. Both paths take the baud rate from cboBR. RS232 and automatic
' USB reading first get a file name from speichern. Loading the form fills the baud and port
' lists, localizes captions through res.Read_ResX and disables the transfer controls. Closing it
' closes SerialPort1 and hands focus back to frmPellaRix.
Imports System.IO.Ports

Partial Public Class SLMRead
    Inherits System.Windows.Forms.Form

    Private Sub ReadStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadStart.Click

        Call starter()

    End Sub
    Sub starter()

        ' The progress bar's maximum is reset to 10000 before each read starts.
        pblesen.Maximum = 10000
        ' The two flags are tested separately, so if both are True the RS232 read runs first and
        ' the USB read runs after it.
        If boolrs232 = True Then
            Call RS232lesen()
        End If
        If boolusb = True Then
            ' In manual mode USBlesen runs without asking for a file name.
            If cbmanuell.Checked = True Then
                baudrate = cboBR.Text
                USBlesen()
            Else
                boolweiter = False
                baudrate = cboBR.Text
                ' This blocks the calling thread for 500 ms before speichern is called.
                System.Threading.Thread.Sleep(500)
                ' The file name returned here is handed to the USB read; without one (cancelled,
                ' message 340) the read-out stops, as in RS232lesen.
                filename = speichern()
                If filename IsNot Nothing Then leseUSB(filename)
            End If

        End If

    End Sub
    Public Sub RS232lesen()
        baudrate = cboBR.Text
        port = cboPorts.Text
        zahl = 0
        If speichern() Is Nothing Then Exit Sub ' abgebrochen: Meldung 340, das Fenster ist zu
        lese()

    End Sub

    Private Sub SLMRead_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SerialPort1.Close()
        Dim frmDaten1 As New SLMRead                     'A new form for 2.window is declared
        frmDaten1.Close()                                'which will close now
        frmPellaRix.buttonKickOff()
        frmPellaRix.buttonKickOn()

        frmPellaRix.BringToFront()                         ' after closing it the mainform jumps to the front
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        frmPellaRix.btnMeltevo_auslesen.BackColor = System.Drawing.Color.FromArgb(255, 250, 205)
        frmPellaRix.btnMeltevo_auslesen.Refresh()

        ' The upper bound is 3, so the array holds four rates at indices 0 to 3.
        Dim myArray(3) As Object

        myArray(0) = 4800
        myArray(1) = 19200
        myArray(2) = 38400
        myArray(3) = 115200


        Label1.Text = res.Read_ResX(language, 392)
        cbübertragung.Items.Add(res.Read_ResX(language, 393))
        cbübertragung.Items.Add(res.Read_ResX(language, 394))
        cbübertragung.Items.Add(res.Read_ResX(language, 395))


        flag = 0

        btnmanulese.Text = res.Read_ResX(language, 371)
        btnbeenden.Text = res.Read_ResX(language, 3)
        rbmittel.Text = res.Read_ResX(language, 493)

        rbdatenlogger.Text = res.Read_ResX(language, 494)
        cbmessungstarten.Text = res.Read_ResX(language, 489)
        Label2.Text = res.Read_ResX(language, 495)
        Label7.Text = res.Read_ResX(language, 496)
        grplesen.Text = res.Read_ResX(language, 334)
        grpkali.Text = res.Read_ResX(language, 450) + " - " + res.Read_ResX(language, 489)
        grpuhr.Text = res.Read_ResX(language, 401)


        btnset.Text = res.Read_ResX(language, 448)
        btnkalib.Text = res.Read_ResX(language, 450)
        cbmanuell.Text = res.Read_ResX(language, 371)
        grpintervall.Text = res.Read_ResX(language, 351)


        Call dterstellen()
        cboBR.Items.AddRange(myArray)
        aktuellesDatum = Date.Now
        rbAutoOFF.Checked = True
        ' Index 0 makes 4800 the default baud rate.
        cboBR.SelectedIndex = 0

        ToolTip1.SetToolTip(btnmacsuchen, res.Read_ResX(language, 457))

        ' Get available serial port names.
        cboPorts.Items.AddRange(SerialPort.GetPortNames())
        ' Setting SelectedIndex to 0 on an empty list would throw, so no port is chosen when none
        ' exists.
        If cboPorts.Items.Count > 0 Then
            cboPorts.SelectedIndex = 0
        End If

        cbübertragung.Enabled = False
        cboPorts.Enabled = False
        cboBR.Enabled = False

        cbmanu.Text = res.Read_ResX(language, 371)
        btnmanulese.Enabled = True
        ' This centers lblconect in Panel1. For example, a width of 200 and a label width of 80
        ' give x = 100 − 40 = 60.
        lblconect.Location = New Point(CInt(Panel1.Bounds.Width / 2 - lblconect.Width / 2), CInt(Panel1.Bounds.Height / 2 - lblconect.Height / 2))
        frmPellaRix.lblStatus_Anzeige.Text = res.Read_ResX(language, 458)
        ReadStart.Text = res.Read_ResX(language, 535)
        btnmacsuchen.Text = res.Read_ResX(language, 536)
    End Sub
End Class
