Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    ' Routinen, deren Verhalten eine spätere Aufgabe festlegt; keine liegt auf dem Startweg.

    ''' <summary>
    ''' Sonnenwerte ermitteln: Auswertung der angezeigten Seite (resultPartTable).
    ''' </summary>
    Sub smalAnalyse()
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Setzt chc1String / chcStringa nach den angekreuzten Größen für Diagramm.
    ''' </summary>
    Sub checkboxcheck()
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Färbt die angekreuzten Größen wie ihre Achsen.
    ''' </summary>
    Sub checkcolor()
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Eingabe geändert (Aufstellung).
    ''' </summary>
    Sub eingabeAenderung()
        Throw New NotImplementedException()
    End Sub

End Class
