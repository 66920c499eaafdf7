Imports System.IO
Imports System.Data

''' <summary>
''' Module list of the program. The data are kept in kennlinienDB.xml beside the program (propfad):
''' tables Hersteller (HerstellerNr, Name), Module and Inverter, the last two joined to their
''' manufacturer by HerstellerNr. The file is read with DataSet.ReadXml into the schema below and
''' written back whole with WriteXml. The searches fill the global dtmodul, shown in dgvdb.
''' </summary>
Public Class datenbank
    Private dsKennlinien As DataSet

    ''' <summary>
    ''' Cell type codes 1 to 19 in the order of the names in the search box (Cbartsuche). Code 0
    ''' is a module of unknown type.
    ''' </summary>
    Private Shared Zellarten() As String = {"--", "mono", "poly", "a-Si (single)", "a-Si (tandem)", "a-Si (triple)", "CdTe", "EFG", "ribbon", "CIS", "Apex", "HIT", "µc-Si", "mono-LGBC", "µc-Si / a-Si", "Spheral Solar c-Si", "DSC", "CSG", "CIGS", "a-Si"}

    Public Sub New()
        dsKennlinien = DBladen()
    End Sub

    ''' <summary>
    ''' Path of the data file in the program folder.
    ''' </summary>
    Friend Shared Function DBpfad() As String
        Return propfad & "/kennlinienDB.xml"
    End Function

    ''' <summary>
    ''' Builds the typed schema and reads the file into it. Without the file the tables stay empty;
    ''' the first insert then writes it.
    ''' </summary>
    Friend Shared Function DBladen() As DataSet
        Dim ds As New DataSet("kennlinienDB")

        Dim herstellertabelle As DataTable = ds.Tables.Add("Hersteller")
        herstellertabelle.Columns.Add("HerstellerNr", GetType(System.Int32))
        herstellertabelle.Columns.Add("Name", GetType(System.String))

        Dim modultabelle As DataTable = ds.Tables.Add("Module")
        modultabelle.Columns.Add("Name", GetType(System.String))
        modultabelle.Columns.Add("HerstellerNr", GetType(System.Int32))
        modultabelle.Columns.Add("Zellart", GetType(System.Int32))
        modultabelle.Columns.Add("Nennleistung", GetType(System.Double))   ' W
        modultabelle.Columns.Add("Vmpp", GetType(System.Double))           ' V
        modultabelle.Columns.Add("Impp", GetType(System.Double))           ' A
        modultabelle.Columns.Add("Voc", GetType(System.Double))            ' V
        modultabelle.Columns.Add("Isc", GetType(System.Double))            ' A
        modultabelle.Columns.Add("TkSpannung", GetType(System.Double))     ' %/K
        modultabelle.Columns.Add("TkStrom", GetType(System.Double))        ' %/K
        modultabelle.Columns.Add("Wirkungsgrad", GetType(System.Double))   ' %
        modultabelle.Columns.Add("Laenge", GetType(System.Double))         ' mm
        modultabelle.Columns.Add("Breite", GetType(System.Double))         ' mm

        Dim invertertabelle As DataTable = ds.Tables.Add("Inverter")
        invertertabelle.Columns.Add("Name", GetType(System.String))
        invertertabelle.Columns.Add("HerstellerNr", GetType(System.Int32))
        invertertabelle.Columns.Add("Nennleistung", GetType(System.Double))      ' kW
        invertertabelle.Columns.Add("MppVon", GetType(System.Double))            ' V
        invertertabelle.Columns.Add("MppBis", GetType(System.Double))            ' V
        invertertabelle.Columns.Add("Eingangsspannung", GetType(System.Double))  ' V, maximale DC-Eingangsspannung
        invertertabelle.Columns.Add("Eta5", GetType(System.Double))              ' % bei 5 % Last
        invertertabelle.Columns.Add("Eta10", GetType(System.Double))
        invertertabelle.Columns.Add("Eta20", GetType(System.Double))
        invertertabelle.Columns.Add("Eta30", GetType(System.Double))
        invertertabelle.Columns.Add("Eta50", GetType(System.Double))
        invertertabelle.Columns.Add("Eta100", GetType(System.Double))

        If File.Exists(DBpfad()) Then
            ds.ReadXml(DBpfad(), XmlReadMode.IgnoreSchema)
        End If
        Return ds
    End Function

    Friend Shared Sub DBspeichern(ByVal ds As DataSet)
        ds.WriteXml(DBpfad(), XmlWriteMode.IgnoreSchema)
    End Sub

    ''' <summary>
    ''' Text literal for a DataTable filter; a quote inside the value is doubled.
    ''' </summary>
    Friend Shared Function Zitat(ByVal wert As String) As String
        Return "'" & wert.Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Key of a manufacturer by name (not case sensitive), -1 if there is none.
    ''' </summary>
    Friend Shared Function Herstellernummer(ByVal ds As DataSet, ByVal name As String) As Integer
        Dim reihen() As DataRow = ds.Tables("Hersteller").Select("Name = " & Zitat(name.Trim))
        If reihen.Length = 0 Then
            Return -1
        End If
        Return reihen(0)("HerstellerNr")
    End Function

    ''' <summary>
    ''' Adds the manufacturer unless it is there and returns its key; the file is saved at once.
    ''' An empty name throws, which the caller shows as a missing entry.
    ''' </summary>
    Friend Shared Function Herstellereintragen(ByVal ds As DataSet, ByVal name As String) As Integer
        If name Is Nothing OrElse name.Trim.Length = 0 Then
            Throw New ArgumentException("Hersteller fehlt")
        End If
        Dim nummer As Integer = Herstellernummer(ds, name)
        If nummer >= 0 Then
            Return nummer
        End If
        Dim hersteller As DataTable = ds.Tables("Hersteller")
        nummer = 1
        If hersteller.Rows.Count > 0 Then
            nummer = CInt(hersteller.Compute("Max(HerstellerNr)", "")) + 1
        End If
        Dim neuerHersteller As DataRow = hersteller.NewRow
        neuerHersteller("HerstellerNr") = nummer
        neuerHersteller("Name") = name.Trim
        hersteller.Rows.Add(neuerHersteller)
        DBspeichern(ds)
        Return nummer
    End Function

    ''' <summary>
    ''' Fills the manufacturer box of the module tab with every manufacturer that has modules.
    ''' </summary>
    Public Sub herstellersuchen()
        Herstellerfuellen(dsKennlinien, "Module", frmPellaRix.cbhersteller)
    End Sub

    ''' <summary>
    ''' Fills a manufacturer box with every manufacturer that has rows in the table (Module or
    ''' Inverter), sorted by name.
    ''' </summary>
    Friend Shared Sub Herstellerfuellen(ByVal ds As DataSet, ByVal tabelle As String, ByVal box As ComboBox)
        box.Items.Clear()
        For Each hersteller As DataRow In ds.Tables("Hersteller").Select("", "Name")
            If ds.Tables(tabelle).Select("HerstellerNr = " & hersteller("HerstellerNr")).Length > 0 Then
                box.Items.Add(hersteller("Name"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Modules of one manufacturer. An unknown name (or none) gives an empty list.
    ''' </summary>
    Public Sub modulesuchen(ByVal hersteller As String)
        Dim nummer As Integer = -1
        If hersteller IsNot Nothing Then
            nummer = Herstellernummer(dsKennlinien, hersteller)
        End If
        modultabellefuellen("HerstellerNr = " & nummer)
    End Sub

    ''' <summary>
    ''' Modules of one cell type (code 0 to 19).
    ''' </summary>
    Public Sub artsuche(ByVal zellart As Integer)
        modultabellefuellen("Zellart = " & zellart)
    End Sub

    ''' <summary>
    ''' Modules with a nominal power from min to max watts.
    ''' </summary>
    Public Sub leistungssuche(ByVal min As Integer, ByVal max As Integer)
        modultabellefuellen("Nennleistung >= " & min & " AND Nennleistung <= " & max)
    End Sub

    ''' <summary>
    ''' Modules with a short-circuit current Isc from min to max amperes.
    ''' </summary>
    Public Sub Kurzsuche(ByVal min As Integer, ByVal max As Integer)
        modultabellefuellen("Isc >= " & min & " AND Isc <= " & max)
    End Sub

    ''' <summary>
    ''' Modules with an open-circuit voltage Voc from min to max volts.
    ''' </summary>
    Public Sub leersuche(ByVal min As Integer, ByVal max As Integer)
        modultabellefuellen("Voc >= " & min & " AND Voc <= " & max)
    End Sub

    ''' <summary>
    ''' Puts the modules found by the filter into dtmodul and shows it in dgvdb.
    ''' </summary>
    Private Sub modultabellefuellen(ByVal filter As String)
        dtmodul.Rows.Clear()
        For Each modul As DataRow In dsKennlinien.Tables("Module").Select(filter, "Name")
            dtmodul.Rows.Add(modulzeile(modul, dtmodul))
        Next
        frmPellaRix.dgvdb.DataSource = dtmodul
    End Sub

    ''' <summary>
    ''' A row of the 12-column module schema (dtmodul, dtauswahl) made from a row of the file.
    ''' </summary>
    Private Function modulzeile(ByVal modul As DataRow, ByVal tabelle As DataTable) As DataRow
        Dim datensatz As DataRow = tabelle.NewRow
        Dim zellart As Integer = modul("Zellart")
        datensatz("Name") = modul("Name")
        If zellart >= 0 And zellart < Zellarten.Length Then
            datensatz("Type") = Zellarten(zellart)
        Else
            datensatz("Type") = Zellarten(0)
        End If
        datensatz("Nominal_Power") = modul("Nennleistung")
        datensatz("Vmpp") = modul("Vmpp")
        datensatz("Impp") = modul("Impp")
        datensatz("Voc") = modul("Voc")
        datensatz("Isc") = modul("Isc")
        datensatz("Coefficient_Voltage") = modul("TkSpannung")
        datensatz("Coefficient_Current") = modul("TkStrom")
        datensatz("Efficiency in %") = modul("Wirkungsgrad")
        datensatz("Length") = modul("Laenge")
        datensatz("Width") = modul("Breite")
        Return datensatz
    End Function

    ''' <summary>
    ''' Selects the module of a project by its name, as a double click in dgvdb does: dtauswahl
    ''' and dtconfig are cleared, the module goes into dtauswahl and the dblmodul* values. The
    ''' module counts are left to the project, which sets them itself. An unknown name leaves
    ''' dtauswahl empty.
    ''' </summary>
    Public Sub NameSuchen(ByVal name As String)
        dtauswahl.Rows.Clear()
        dtconfig.Rows.Clear()
        If name Is Nothing Then
            Exit Sub
        End If
        Dim reihen() As DataRow = dsKennlinien.Tables("Module").Select("Name = " & Zitat(name.Trim))
        If reihen.Length = 0 Then
            Exit Sub
        End If
        Dim datensatz2 As DataRow = modulzeile(reihen(0), dtauswahl)

        dblmodulUmpp = datensatz2("Vmpp")
        dblmodulImpp = datensatz2("Impp")
        dblmodulUoc = datensatz2("Voc")
        dblmodulisc = datensatz2("Isc")
        dblmodulPmpp = datensatz2("Nominal_Power")
        dblmodulTkU = datensatz2("Coefficient_Voltage")
        dblmodulTkI = datensatz2("Coefficient_Current")
        dblmoduleta = datensatz2("Efficiency in %")
        dblmodullength = datensatz2("Length")
        dblmodulwidth = datensatz2("Width")

        dtauswahl.Rows.Add(datensatz2)
        frmPellaRix.dgvauswahl.DataSource = dtauswahl
        boolSolarmodulgewählt = True
        modulname = datensatz2("Name")
    End Sub

    ''' <summary>
    ''' Returns the key of the manufacturer, adding it if it is new.
    ''' </summary>
    Public Function InsertintoManu(ByVal hersteller As String) As Integer
        Return Herstellereintragen(dsKennlinien, hersteller)
    End Function

    ''' <summary>
    ''' Adds a module and saves the file. False if the name is empty or already there, or if the
    ''' row cannot be stored.
    ''' </summary>
    Public Function InsertInDB(ByVal name As String, ByVal hersteller As Integer, ByVal zellart As Integer, ByVal nennleistung As Double, ByVal vmpp As Double, ByVal impp As Double, ByVal isc As Double, ByVal voc As Double, ByVal tkSpannung As Double, ByVal tkStrom As Double, ByVal laenge As Double, ByVal breite As Double, ByVal wirkungsgrad As Double) As Boolean
        Try
            If name Is Nothing OrElse name.Trim.Length = 0 Then
                Return False
            End If
            Dim tabelle As DataTable = dsKennlinien.Tables("Module")
            If tabelle.Select("Name = " & Zitat(name.Trim)).Length > 0 Then
                Return False
            End If
            Dim modul As DataRow = tabelle.NewRow
            modul("Name") = name.Trim
            modul("HerstellerNr") = hersteller
            modul("Zellart") = zellart
            modul("Nennleistung") = nennleistung
            modul("Vmpp") = vmpp
            modul("Impp") = impp
            modul("Voc") = voc
            modul("Isc") = isc
            modul("TkSpannung") = tkSpannung
            modul("TkStrom") = tkStrom
            modul("Wirkungsgrad") = wirkungsgrad
            modul("Laenge") = laenge
            modul("Breite") = breite
            tabelle.Rows.Add(modul)
            DBspeichern(dsKennlinien)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
