Imports System.IO
Imports System.Data

''' <summary>
''' Inverter list of the program, table Inverter of kennlinienDB.xml (file, schema and the shared
''' manufacturer table as in datenbank). The searches fill the global dtinverter, shown in
''' dgvinverter.
''' </summary>
Public Class inverterdb
    Private dsKennlinien As DataSet

    Public Sub New()
        dsKennlinien = datenbank.DBladen()
    End Sub

    ''' <summary>
    ''' Fills the manufacturer box of the inverter tab with every manufacturer that has inverters.
    ''' </summary>
    Public Sub invherstellersuchen()
        datenbank.Herstellerfuellen(dsKennlinien, "Inverter", frmPellaRix.cbinverterhersteller)
    End Sub

    ''' <summary>
    ''' Inverters of one manufacturer. An unknown name (or none) gives an empty list.
    ''' </summary>
    Public Sub Invertersuchen(ByVal hersteller As String)
        Dim nummer As Integer = -1
        If hersteller IsNot Nothing Then
            nummer = datenbank.Herstellernummer(dsKennlinien, hersteller)
        End If
        invertertabellefuellen("HerstellerNr = " & nummer)
    End Sub

    ''' <summary>
    ''' Inverters with a nominal power from min to max kW.
    ''' </summary>
    Public Sub invleistungssuche(ByVal min As Integer, ByVal max As Integer)
        invertertabellefuellen("Nennleistung >= " & min & " AND Nennleistung <= " & max)
    End Sub

    ''' <summary>
    ''' Inverters with an input voltage from min to max volts.
    ''' </summary>
    Public Sub InvEingangsSpannungSuchen(ByVal min As Integer, ByVal max As Integer)
        invertertabellefuellen("Eingangsspannung >= " & min & " AND Eingangsspannung <= " & max)
    End Sub

    ''' <summary>
    ''' Puts the inverters found by the filter into dtinverter and shows it in dgvinverter.
    ''' </summary>
    Private Sub invertertabellefuellen(ByVal filter As String)
        frmPellaRix.dgvinverter.DataSource = Nothing
        dtinverter.Rows.Clear()
        For Each inverter As DataRow In dsKennlinien.Tables("Inverter").Select(filter, "Name")
            dtinverter.Rows.Add(inverterzeile(inverter, dtinverter))
        Next
        frmPellaRix.dgvinverter.DataSource = dtinverter
    End Sub

    ''' <summary>
    ''' A row of the 11-column inverter schema (dtinverter, dtinvauswahl) made from a row of the
    ''' file.
    ''' </summary>
    Private Function inverterzeile(ByVal inverter As DataRow, ByVal tabelle As DataTable) As DataRow
        Dim datensatz As DataRow = tabelle.NewRow
        datensatz("Name") = inverter("Name")
        datensatz("Nominal_Power") = inverter("Nennleistung")
        datensatz("Mpp from") = inverter("MppVon")
        datensatz("Mpp to") = inverter("MppBis")
        datensatz("effectiveness_5") = inverter("Eta5")
        datensatz("effectiveness_10") = inverter("Eta10")
        datensatz("effectiveness_20") = inverter("Eta20")
        datensatz("effectiveness_30") = inverter("Eta30")
        datensatz("effectiveness_50") = inverter("Eta50")
        datensatz("effectiveness_100") = inverter("Eta100")
        datensatz("Input Voltage") = inverter("Eingangsspannung")
        Return datensatz
    End Function

    ''' <summary>
    ''' Selects the inverter of a project by its name, as a double click in dgvinverter does: the
    ''' inverter goes into dtinvauswahl and the dblInv* values. An unknown name leaves dtinvauswahl
    ''' empty.
    ''' </summary>
    Public Sub invnamesuchen(ByVal name As String)
        dtinvauswahl.Clear()
        If name Is Nothing Then
            Exit Sub
        End If
        Dim reihen() As DataRow = dsKennlinien.Tables("Inverter").Select("Name = " & datenbank.Zitat(name.Trim))
        If reihen.Length = 0 Then
            Exit Sub
        End If
        Dim datensatz2 As DataRow = inverterzeile(reihen(0), dtinvauswahl)

        strInvNAme = datensatz2("Name")
        dblInvNomPower = datensatz2("Nominal_Power")
        dblInvMPPfrom = datensatz2("Mpp from")
        dblInvMppto = datensatz2("Mpp to")
        dblInvEff5 = datensatz2("effectiveness_5")
        dblInvEff10 = datensatz2("effectiveness_10")
        dblInvEff20 = datensatz2("effectiveness_20")
        dblInvEff30 = datensatz2("effectiveness_30")
        dblInvEff50 = datensatz2("effectiveness_50")
        dblInvEff100 = datensatz2("effectiveness_100")

        dtinvauswahl.Rows.Add(datensatz2)
        boolInvertergewählt = True
        frmPellaRix.dgvinverterauswahl.DataSource = dtinvauswahl
    End Sub

    ''' <summary>
    ''' Returns the key of the manufacturer, adding it if it is new.
    ''' </summary>
    Public Function InsertintoManu(ByVal hersteller As String) As Integer
        Return datenbank.Herstellereintragen(dsKennlinien, hersteller)
    End Function

    ''' <summary>
    ''' Adds an inverter and saves the file. False if the name is empty or already there, or if the
    ''' row cannot be stored.
    ''' </summary>
    Public Function InsertInDB(ByVal name As String, ByVal hersteller As Integer, ByVal nennleistung As Double, ByVal mppVon As Double, ByVal mppBis As Double, ByVal eingangsspannung As Double, ByVal eta5 As Double, ByVal eta10 As Double, ByVal eta20 As Double, ByVal eta30 As Double, ByVal eta50 As Double, ByVal eta100 As Double) As Boolean
        Try
            If name Is Nothing OrElse name.Trim.Length = 0 Then
                Return False
            End If
            Dim tabelle As DataTable = dsKennlinien.Tables("Inverter")
            If tabelle.Select("Name = " & datenbank.Zitat(name.Trim)).Length > 0 Then
                Return False
            End If
            Dim inverter As DataRow = tabelle.NewRow
            inverter("Name") = name.Trim
            inverter("HerstellerNr") = hersteller
            inverter("Nennleistung") = nennleistung
            inverter("MppVon") = mppVon
            inverter("MppBis") = mppBis
            inverter("Eingangsspannung") = eingangsspannung
            inverter("Eta5") = eta5
            inverter("Eta10") = eta10
            inverter("Eta20") = eta20
            inverter("Eta30") = eta30
            inverter("Eta50") = eta50
            inverter("Eta100") = eta100
            tabelle.Rows.Add(inverter)
            datenbank.DBspeichern(dsKennlinien)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
