Partial Public Class SLMRead
    Inherits System.Windows.Forms.Form

    ' Routinen, deren Verhalten eine spätere Aufgabe festlegt; keine liegt auf dem Startweg.

    ''' <summary>
    ''' Gerät suchen (MAC suchen): Verbindung zur HID-Brücke, Text für ReadResult.
    ''' </summary>
    Function Verbinden() As String
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Nach dem USB-Download: &lt;Datei&gt;.tel in dteinlesen lesen und auswerten.
    ''' </summary>
    Sub dtauswerten()
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Verbindung zu: HID-Verbindung schließen, Oberfläche nach der Übertragung zurücksetzen.
    ''' </summary>
    Sub verbindungzu()
        Throw New NotImplementedException()
    End Sub

    Sub updateReadres()
        Throw New NotImplementedException()
    End Sub

    Sub updateReadres2()
        Throw New NotImplementedException()
    End Sub

    Sub updateReadres3()
        Throw New NotImplementedException()
    End Sub

    Sub updateReadreslesestart()
        Throw New NotImplementedException()
    End Sub

    Sub updateReadresschreibe()
        Throw New NotImplementedException()
    End Sub

    Sub updateReadresverarbeite()
        Throw New NotImplementedException()
    End Sub

End Class
