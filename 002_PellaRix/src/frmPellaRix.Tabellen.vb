Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Spalten der Messwerttabellen table, smaltable und dtausschnitt. Die Reihenfolge ist die der
    ''' Spaltennummern, die Diagramm (DataType(0) bis DataType(13)) und ausschnitt erwarten:
    ''' 0 Nummer, 1 Zeit, 2 Ptot, 3 Tmes, 4 Tmod, 5 Pmpp, 6 Umpp, 7 Impp, 8 Eta, 9 Pmppv,
    ''' 10 Ftmes, 11 Ftmod, 12 InvStatus, 13 InvPower.
    ''' </summary>
    Private Function Messwertspalten() As DataColumn()
        Return New DataColumn() {
            New DataColumn("Nummer", GetType(System.Int32)),
            New DataColumn("Zeit", GetType(System.DateTime)),
            New DataColumn("Ptot", GetType(System.Double)),
            New DataColumn("Tmes", GetType(System.Double)),
            New DataColumn("Tmod", GetType(System.Double)),
            New DataColumn("Pmpp", GetType(System.Double)),
            New DataColumn("Umpp", GetType(System.Double)),
            New DataColumn("Impp", GetType(System.Double)),
            New DataColumn("Eta", GetType(System.Double)),
            New DataColumn("Pmppv", GetType(System.Double)),
            New DataColumn("Ftmes", GetType(System.Double)),
            New DataColumn("Ftmod", GetType(System.Double)),
            New DataColumn("InvStatus", GetType(System.String)),
            New DataColumn("InvPower", GetType(System.Double))}
    End Function

    ''' <summary>
    ''' Die Tabellen werden in New angelegt und nach Reset hier wieder mit Spalten versehen; das
    ''' Objekt bleibt dasselbe, damit Gitter und Diagramm gebunden bleiben.
    ''' </summary>
    Sub erstelleTabelle()
        If table Is Nothing Then table = New DataTable
        Dim sp() As DataColumn = Messwertspalten()
        spaNr = sp(0) : spaZeit = sp(1) : spaPtot = sp(2) : spaTmes = sp(3) : spaTmod = sp(4)
        spaPmpp = sp(5) : spaUmpp = sp(6) : spaImpp = sp(7) : spaEta = sp(8) : spaPmppV = sp(9)
        spaFtmes = sp(10) : spaFtmod = sp(11) : spaInvStatus = sp(12) : spaInvPower = sp(13)
        table.Columns.AddRange(sp)
    End Sub

    ''' <summary>
    ''' Gleiches Schema wie table, denn die Zeilen werden mit ImportRow übernommen.
    ''' </summary>
    Sub erstellesmaltable()
        If smaltable Is Nothing Then smaltable = New DataTable
        Dim sp() As DataColumn = Messwertspalten()
        spaNrs = sp(0) : spaZeits = sp(1) : spaPtots = sp(2) : spaTmess = sp(3) : spaTmods = sp(4)
        spaPmpps = sp(5) : spaUmpps = sp(6) : spaImpps = sp(7) : spaEtas = sp(8) : spaPmppVs = sp(9)
        smaltable.Columns.AddRange(sp)
    End Sub

    Sub erstelleausschnitt()
        If dtausschnitt Is Nothing Then dtausschnitt = New DataTable
        dtausschnitt.Columns.AddRange(Messwertspalten())
    End Sub

    ''' <summary>
    ''' Spalten der Ergebnistabellen, wie addcustomresulttable und addcustomresultalltable sie
    ''' zeigen; die Werte sind formatierte Texte.
    ''' </summary>
    Private Sub Ergebnisspalten(ByVal tabelle As DataTable)
        For Each spalte As String In New String() {"Bezeichnung", "Gesamt", "Einheit1", "Durchschnitt", "Einheit2", "Maximum", "Einheit3"}
            tabelle.Columns.Add(New DataColumn(spalte, GetType(System.String)))
        Next
    End Sub

    Sub erstelleresultParttable()
        If resultPartTable Is Nothing Then resultPartTable = New DataTable
        Ergebnisspalten(resultPartTable)
        spa1Name = resultPartTable.Columns("Bezeichnung")
        spa1Gesamt = resultPartTable.Columns("Gesamt")
        spa1Average = resultPartTable.Columns("Durchschnitt")
        spa1Maximum = resultPartTable.Columns("Maximum")
        spa1Einheit = resultPartTable.Columns("Einheit1")
    End Sub

    Sub erstelleresultAlltable()
        If resultAllTable Is Nothing Then resultAllTable = New DataTable
        Ergebnisspalten(resultAllTable)
        spa2Name = resultAllTable.Columns("Bezeichnung")
        spa2Gesamt = resultAllTable.Columns("Gesamt")
        spa2Einheit1 = resultAllTable.Columns("Einheit1")
        spa2Average = resultAllTable.Columns("Durchschnitt")
        spa2Einheit2 = resultAllTable.Columns("Einheit2")
        spa2Maximum = resultAllTable.Columns("Maximum")
        spa2Einheit = resultAllTable.Columns("Einheit3")
    End Sub

    ''' <summary>
    ''' Projektdaten (Dateikopf der Messung) als Paare Bezeichnung / Wert, gezeigt in dgprojDaten.
    ''' </summary>
    Sub erstelleProjektErgebnisse()
        If dtprojErgeb Is Nothing Then dtprojErgeb = New DataTable
        dtprojErgeb.Columns.Add(New DataColumn("Bezeichnung", GetType(System.String)))
        dtprojErgeb.Columns.Add(New DataColumn("Value", GetType(System.String)))
    End Sub

    ''' <summary>
    ''' Erstellen der Invertertabelle: Auswertung des Wechselrichters je Arbeitspunkt.
    ''' </summary>
    Sub InverterErgerstellen()
        dtInverterAuswertung = New DataTable
        dtInverterAuswertung.Columns.Add(New DataColumn("Nummer", GetType(System.Int32)))
        dtInverterAuswertung.Columns.Add(New DataColumn("Zeit", GetType(System.DateTime)))
        dtInverterAuswertung.Columns.Add(New DataColumn("Pmpp", GetType(System.Double)))
        dtInverterAuswertung.Columns.Add(New DataColumn("Umpp", GetType(System.Double)))
        dtInverterAuswertung.Columns.Add(New DataColumn("Pmppv", GetType(System.Double)))
        dtInverterAuswertung.Columns.Add(New DataColumn("InvStatus", GetType(System.String)))
    End Sub

End Class
