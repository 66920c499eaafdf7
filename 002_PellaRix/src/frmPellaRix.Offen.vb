Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    ' Routinen, deren Verhalten eine spätere Aufgabe festlegt; keine liegt auf dem Startweg.

    ''' <summary>
    ''' Projekt (.prj) speichern.
    ''' </summary>
    Sub ProjektSpeichern()
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Projektdatei anlegen oder öffnen.
    ''' </summary>
    Sub Projekt_erstellen(ByVal strDatei As String)
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Export der Tabelle: 1 = nur Nummer, Zeit, Ptot, Tmes (nicht berechnet), 0 = alle Spalten.
    ''' </summary>
    Sub Table_datei_erstellen(ByVal modus As Integer)
        Throw New NotImplementedException()
    End Sub

End Class
