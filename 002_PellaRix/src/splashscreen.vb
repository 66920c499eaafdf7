Option Strict On
Option Explicit On

Imports System.Threading.Thread
Imports System.Threading
Public Class splashscreen

    Public Thread2 As Thread
    Public i As Integer

    Public UpdatePB As New MethodInvoker(AddressOf updateProbar)

    Private Sub splashscreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Centers on the primary screen; e.g. 356x208 on 1920x1080 gives (782, 436).
        Me.Location = New System.Drawing.Point(CInt(Screen.PrimaryScreen.Bounds.Width / 2 - Me.Width / 2), CInt(Screen.PrimaryScreen.Bounds.Height / 2 - Me.Height / 2))
        Me.BringToFront()
        Me.Show()

        Thread2 = New Thread(AddressOf autostart)
        Thread2.SetApartmentState(System.Threading.ApartmentState.STA) 'um Backgroundworker verwenden zu können!!!!
        Thread2.Start() 'Thread starten 
    End Sub
    Sub autostart()

        ' i also grows inside the loop, so the bar shows 1, 3, ... 1501 over 751 steps of at least
        ' 5 ms each; i must stay at or below ProgressBar1.Maximum (1801).
        For i = 0 To 1500
            ' Nach einem Startfehler endet der Fortschritt gleich, und der Dialog schließt sich.
            If StartbildschirmSchliessen Then Exit For

            i += 1
            ' Invoke runs updateProbar on the UI thread and waits, so the bar reads i before it
            ' changes again.
            Me.Invoke(Me.UpdatePB)

            System.Threading.Thread.Sleep(5)
        Next

        Me.Invoke(New MethodInvoker(AddressOf Me.Close)) ' schließt den Dialog auf seinem Thread (Mono bricht ShowDialog mit Abort nicht ab)
        Try
            ' Unter Mono sperrt die modale Schleife des Startbildschirms alle Fenster, auch das
            ' Hauptfenster, und gibt sie erst an ihrem Ende wieder frei; ein Abort davor ließ das
            ' Hauptfenster gesperrt oder beendete das Programm (ThreadAbortException in der Schleife).
            ' Darum erst warten, bis der Thread nach dem Schließen von selbst endet.
            Thread1.Join(5000)
            Thread1.Abort()
        Catch ex As Exception
        End Try

        Try
            Thread2.Abort()
        Catch ex As Exception

        End Try

        Me.Close()

    End Sub
    Sub updateProbar()
        ProgressBar1.Value = i
        ProgressBar1.Refresh()


    End Sub
End Class
