' Holds the program's shared plumbing and global state: a lazily created resource manager, typed
' application and user settings behind one synchronized settings object, and Module1, whose public
' fields carry module, inverter and comparison data between forms. dterstellen must run before any
' form touches the data tables, because they stay Nothing until it builds them. It also replaces
' them with new empty tables each time it runs. ort needs propfad set and its file present before
' it is called, since it reads the storage location from there. MakeScreenShot and P2STr are
' standalone helpers that use no shared state.
Imports System.IO
Imports ChartFX.Data
Imports System.Threading
Namespace My.Resources
''' <summary>
''' Gives typed access to the embedded resources, with the manager built on first use and the lookup
''' culture kept in a field.
''' </summary>
<Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")> _
Friend Module Resources

    Private resourceMan As Global.System.Resources.ResourceManager

    Private resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' The manager is created only on the first read. Later reads return the same cached
            ' instance, so every caller shares one resource cache.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' PellaRix.Resources must match the embedded resource name, or lookups fail with
                ' MissingManifestResourceException.
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("PellaRix.Resources", GetType(Resources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            ' The value is stored only. Setting Nothing leaves culture selection to the
            ' ResourceManager's own default, which is the current UI culture.
            resourceCulture = value
        End Set
    End Property
End Module
End Namespace
Namespace My
<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")> _
Partial Friend NotInheritable Class MySettings
    Inherits System.Configuration.ApplicationSettingsBase

    ''' <summary>
    ''' Synchronized wraps the single instance so that reads and writes from several threads are
    ''' serialized. Default and My.Settings both hand out this one wrapper.
    ''' </summary>
    Private Shared defaultInstance As MySettings = CType(System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
        MyBase.New()
    End Sub

    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            Return defaultInstance
        End Get
    End Property

    ''' <summary>
    ''' Application-scoped settings are read-only at run time. The value comes from the application
    ''' configuration, or from the attribute default when no entry exists.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("DBM_SECRET_PLACEHOLDER")> _
    Public ReadOnly Property DBM() As String
        Get
            ' The indexer returns Object, so the CType cast restores the declared String type.
            Return CType(Me("DBM"), String)
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("DBI_SECRET_PLACEHOLDER")> _
    Public ReadOnly Property DBI() As String
        Get
            Return CType(Me("DBI"), String)
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("ZWO_SECRET_PLACEHOLDER")> _
    Public ReadOnly Property zwo() As String
        Get
            Return CType(Me("zwo"), String)
        End Get
    End Property

    ''' <summary>
    ''' User-scoped settings can be changed at run time. The setter changes only the in-memory value
    ''' until the settings object is saved, and then it lands in the per-user configuration.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("EINS_SECRET_PLACEHOLDER")> _
     Public Property eins() As String
        Get
            Return CType(Me("eins"), String)
        End Get
        Set(ByVal value As String)
            Me("eins") = value
        End Set
    End Property

    ''' <summary>
    ''' Server der Update-Suche (ftpdown); ein Lauf stellt ihn in seiner user.config (unter Mono in
    ''' ~/.local/share/PellaRix/PellaRix.exe_Url_..., siehe README) oder zur Laufzeit auf seinen
    ''' eigenen Rechner.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("files.example")> _
     Public Property FtpServer() As String
        Get
            Return CType(Me("FtpServer"), String)
        End Get
        Set(ByVal value As String)
            Me("FtpServer") = value
        End Set
    End Property
End Class

End Namespace
Namespace My
''' <summary>
''' Backs My.Settings, so code anywhere reaches the same synchronized MySettings instance without
''' naming the class.
''' </summary>
<Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Module MySettingsProperty
    <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
    Friend ReadOnly Property Settings() As Global.PellaRix.My.MySettings
        Get
            Return Global.PellaRix.My.MySettings.Default
        End Get
    End Property
End Module
End Namespace
''' <summary>
''' Module-wide public fields act as global state. Any form can read or overwrite them, so the order
''' in which forms set and read a value matters more than any single declaration.
''' </summary>
Module Module1
    Public Thread1 As Thread
    ' Gesetzt, wenn der Start scheitert: der Startbildschirm auf Thread1 schließt sich dann gleich.
    Public StartbildschirmSchliessen As Boolean
    Public eins As Boolean = False
    Public nummer As Integer = 0
    Public booldraw As Integer = 0
    Public ausgewähltesTab As Integer
    Public propfad As String

    Public dblanlagenertrag As Double
    ''' <summary>
    ''' Starts at zero, so a comparison against it picks the first positive inverter value it meets.
    ''' </summary>
    Public dblInvmax As Double = 0
    Public dblInvPowerSumme As Double = 0
    Public einmal As Integer = 0
    Public dblmodulPmpp As Double
    Public dblmodulUmpp As Double
    Public dblmodulImpp As Double
    Public dblmodulUoc As Double
    Public dblmodulisc As Double
    Public dblmodulTkU As Double
    Public dblmodulTkI As Double
    Public MeineVersion As Date = "10.06.2012"
    Public modulumppberechnet As Double
    Public modulimppberechnet As Double
    Public modulleistungberechnet As Double

    ''' <summary>
    ''' Every DataTable field is Nothing until dterstellen assigns a fresh table. Reading Columns or
    ''' Rows before that call raises NullReferenceException.
    ''' </summary>
    Public dtmodul As System.Data.DataTable
    Public dtInverterAuswertung As System.Data.DataTable
    Public dtauswahl As System.Data.DataTable
    Public dtinverter As System.Data.DataTable
    Public dtinvauswahl As System.Data.DataTable
    Public dtkennlinie As System.Data.DataTable
    Public dtvergleich1 As System.Data.DataTable
    Public dtvergleich2 As System.Data.DataTable

    Public dtVergleich2Berechnung As System.Data.DataTable
    Public dtVergleich1Berechnung As System.Data.DataTable
    Public modulname As String

    Public language As String = "en"
    Public res As New Quateto.StringRes
    Public aI As Double
    Public OSversion As String
    Public modulflaeche As Double

    Public boolrb As Boolean = False
    Public boolSolarmodulgewählt As Boolean = False
    Public boolInvertergewählt As Boolean = False
    Public boolerweitereModule As Boolean = False
    Public intAnzModulString As Integer
    Public intAnzString As Integer
    Public dblmoduleta As Double
    Public dblmodullength As Double
    Public dblmodulwidth As Double
    Public dbleinstarhlungTotal As Double
    Public intmodulanzahl As Integer
    Public strdyneta As String
    ''' <summary>
    ''' VB array bounds are upper indices, so dbldyneta has 200 elements, 0 to 199, one per 5 W/m².
    ''' </summary>
    Public dbldyneta(199) As Double
    Public dtconfig As DataTable
    ''' <summary>
    ''' A bound of 20 gives 21 slots, indexes 0 to 20. TagesArray2, tageszaehler2 and Tagesposition2
    ''' mirror these three fields for the second comparison.
    ''' </summary>
    Public TagesArray(20) As Integer
    Public tageszaehler As Integer = 0
    Public Tagesposition As Integer = 0
    ''' <summary>
    ''' Separate loaded flags for the two comparison series, matching the separate tables
    ''' dtvergleich1 and dtvergleich2.
    ''' </summary>
    Public Vergleich1Dtaeigeladen As Boolean = False
    Public TagesArray2(20) As Integer
    Public tageszaehler2 As Integer = 0
    Public Tagesposition2 As Integer = 0
    Public Vergleich2Dtaeigeladen As Boolean = False
    Public dblInvMPPfrom As Double
    Public dblInvMppto As Double
    Public dblInvNomPower As Double
    Public strInvNAme As String
    Public dblInvEff5 As Double
    Public dblInvEff10 As Double
    Public dblInvEff20 As Double
    Public dblInvEff30 As Double
    Public dblInvEff50 As Double
    Public dblInvEff100 As Double
    Public boolverglich1IstProjektDatei As Boolean
    Public boolverglich2IstProjektDatei As Boolean
    Public speicherort As String
    Public strKetteAlt As String
    ''' <summary>
    ''' A single Dim list with one As clause types all four names as String.
    ''' </summary>
    Public endjahr, enddatum, endstunde, Datumende As String
    Public dateEnde As Date
    Public boolweiter As Boolean

    Public rbzaehler As Integer
    Public strrb As String
    Public startzeit As String
    Public endzeit As String
    Public dblInvLeistung As Double
    ''' <summary>
    ''' The int prefix notwithstanding, these three fields are Decimal, so fractional values are
    ''' kept rather than truncated.
    ''' </summary>
    Public intEPROMsize As Decimal
    Public intAnzahlEPROM As Decimal
    Public intAktuellerSpeicherstand As Decimal
    Public dblSpeicher As Double
    Public dtInvmodul As System.Data.DataTable

    ''' <summary>
    ''' Sets speicherort from the first line of speicherort.txt in propfad and shows that line in
    ''' frmspeicherort.txtpfad. If propfad is unset or the file is missing, the StreamReader
    ''' constructor throws and nothing is assigned.
    ''' </summary>
    Sub ort()
        Dim sr As New StreamReader(propfad & "/speicherort.txt")
        Dim pfad As String
        pfad = sr.ReadLine
        speicherort = pfad
        ' The text box gets the raw line before the fallback below is applied. For an empty file,
        ' ReadLine gives Nothing, so the box shows empty text while speicherort becomes propfad.
        frmspeicherort.txtpfad.Text = speicherort
        sr.Close()
        ' In VB a String compared with = Nothing is also true for "". So both an empty file and an
        ' empty first line fall back to the program folder in propfad.
        If speicherort = Nothing Then
            speicherort = propfad
        End If
    End Sub
    'function for screenshot
    Public Function MakeScreenShot() As Bitmap
        ' Only the primary screen's bounds are used, so content on other monitors is not captured.
        Dim bounds As System.Drawing.Rectangle = Screen.PrimaryScreen.Bounds
        ' The bitmap is sized exactly to the primary screen. For a 1920x1080 screen that is a 1920
        ' by 1080 image. The caller receives it and is responsible for disposing it.
        Dim screenshot As New Bitmap(bounds.Width, bounds.Height)

        ' Using disposes the Graphics object once the copy is done. The bitmap itself stays alive
        ' because it is returned.
        Using g As Drawing.Graphics = Drawing.Graphics.FromImage(screenshot)
            ' Copies a block the size of the bitmap from screen coordinate 0,0 to bitmap
            ' coordinate 0,0. That matches the primary screen, whose bounds begin at the origin.
            g.CopyFromScreen(0, 0, 0, 0, screenshot.Size)
        End Using

        Return screenshot
    End Function
    ''' <summary>
    ''' Replaces every shared table with a new one, so any rows loaded earlier are discarded on each
    ''' call. dtconfig is created with no columns; whoever fills it must add them first.
    ''' </summary>
    Public Sub dterstellen()
        'Tabelle für Konfigurationsdatei
        dtconfig = New DataTable

        ' dtmodul, dtInvmodul and dtauswahl get the same twelve columns in the same order. That
        ' lets a row's ItemArray be copied from one table into another by position.
        dtmodul = New DataTable
        Dim Name As New DataColumn("Name", GetType(System.String))
        Dim solartype As New DataColumn("Type", GetType(System.String))
        Dim leistung As New DataColumn("Nominal_Power", GetType(System.Double))
        Dim modulpmpp As New DataColumn("Vmpp", GetType(System.Double))
        Dim modulimpp As New DataColumn("Impp", GetType(System.Double))
        Dim modulUOC As New DataColumn("Voc", GetType(System.Double))
        Dim modulISC As New DataColumn("Isc", GetType(System.Double))
        Dim modulTKU As New DataColumn("Coefficient_Voltage", GetType(System.Double))
        Dim modulTKI As New DataColumn("Coefficient_Current", GetType(System.Double))
        Dim dyneta As New DataColumn("Efficiency in %", GetType(System.Double))
        Dim modullength As New DataColumn("Length", GetType(System.Double))
        Dim modulwidth As New DataColumn("Width", GetType(System.Double))
        dtmodul.Columns.Add(Name)
        dtmodul.Columns.Add(solartype)
        dtmodul.Columns.Add(leistung)
        dtmodul.Columns.Add(modulpmpp)
        dtmodul.Columns.Add(modulimpp)
        dtmodul.Columns.Add(modulUOC)
        dtmodul.Columns.Add(modulISC)
        dtmodul.Columns.Add(modulTKU)
        dtmodul.Columns.Add(modulTKI)
        dtmodul.Columns.Add(dyneta)
        dtmodul.Columns.Add(modullength)
        dtmodul.Columns.Add(modulwidth)
        dtInvmodul = New DataTable
        ' Fresh DataColumn objects are required here, because a column can belong to only one
        ' table. Adding the instances already placed in dtmodul to dtInvmodul would throw
        ' ArgumentException.
        Name = New DataColumn("Name", GetType(System.String))
        solartype = New DataColumn("Type", GetType(System.String))
        leistung = New DataColumn("Nominal_Power", GetType(System.Double))
        modulpmpp = New DataColumn("Vmpp", GetType(System.Double))
        modulimpp = New DataColumn("Impp", GetType(System.Double))
        modulUOC = New DataColumn("Voc", GetType(System.Double))
        modulISC = New DataColumn("Isc", GetType(System.Double))
        modulTKU = New DataColumn("Coefficient_Voltage", GetType(System.Double))
        modulTKI = New DataColumn("Coefficient_Current", GetType(System.Double))
        dyneta = New DataColumn("Efficiency in %", GetType(System.Double))
        modullength = New DataColumn("Length", GetType(System.Double))
        modulwidth = New DataColumn("Width", GetType(System.Double))
        dtInvmodul.Columns.Add(Name)
        dtInvmodul.Columns.Add(solartype)
        dtInvmodul.Columns.Add(leistung)
        dtInvmodul.Columns.Add(modulpmpp)
        dtInvmodul.Columns.Add(modulimpp)
        dtInvmodul.Columns.Add(modulUOC)
        dtInvmodul.Columns.Add(modulISC)
        dtInvmodul.Columns.Add(modulTKU)
        dtInvmodul.Columns.Add(modulTKI)
        dtInvmodul.Columns.Add(dyneta)
        dtInvmodul.Columns.Add(modullength)
        dtInvmodul.Columns.Add(modulwidth)
        ' The selection table repeats the module schema with its own column objects, for the same
        ' one-table-per-column rule.
        dtauswahl = New DataTable
        Dim Name1 As New DataColumn("Name", GetType(System.String))
        Dim solartype1 As New DataColumn("Type", GetType(System.String))
        Dim leistung1 As New DataColumn("Nominal_Power", GetType(System.Double))
        Dim modulpmpp1 As New DataColumn("Vmpp", GetType(System.Double))
        Dim modulimpp1 As New DataColumn("Impp", GetType(System.Double))
        Dim modulUOC1 As New DataColumn("Voc", GetType(System.Double))
        Dim modulISC1 As New DataColumn("Isc", GetType(System.Double))
        Dim modulTKU1 As New DataColumn("Coefficient_Voltage", GetType(System.Double))
        Dim modulTKI1 As New DataColumn("Coefficient_Current", GetType(System.Double))
        Dim dyneta1 As New DataColumn("Efficiency in %", GetType(System.Double))
        Dim modullength1 As New DataColumn("Length", GetType(System.Double))
        Dim modulwidth1 As New DataColumn("Width", GetType(System.Double))
        dtauswahl.Columns.Add(Name1)
        dtauswahl.Columns.Add(solartype1)
        dtauswahl.Columns.Add(leistung1)
        dtauswahl.Columns.Add(modulpmpp1)
        dtauswahl.Columns.Add(modulimpp1)
        dtauswahl.Columns.Add(modulUOC1)
        dtauswahl.Columns.Add(modulISC1)
        dtauswahl.Columns.Add(modulTKU1)
        dtauswahl.Columns.Add(modulTKI1)
        dtauswahl.Columns.Add(dyneta1)
        dtauswahl.Columns.Add(modullength1)
        dtauswahl.Columns.Add(modulwidth1)
        ' Inverter rows hold efficiencies at 5, 10, 20, 30, 50 and 100 percent load. These match
        ' the dblInvEff5 to dblInvEff100 fields. dtinvauswahl below repeats this exact
        ' eleven-column layout.
        dtinverter = New DataTable
        Dim Name3 As New DataColumn("Name", GetType(System.String))
        Dim peak3 As New DataColumn("Nominal_Power", GetType(System.Double))
        Dim mppfrom3 As New DataColumn("Mpp from", GetType(System.Double))
        Dim mppto3 As New DataColumn("Mpp to", GetType(System.Double))
        Dim eta53 As New DataColumn("effectiveness_5", GetType(System.Double))
        Dim eta103 As New DataColumn("effectiveness_10", GetType(System.Double))
        Dim eta203 As New DataColumn("effectiveness_20", GetType(System.Double))
        Dim eta303 As New DataColumn("effectiveness_30", GetType(System.Double))
        Dim eta503 As New DataColumn("effectiveness_50", GetType(System.Double))
        Dim eta1003 As New DataColumn("effectiveness_100", GetType(System.Double))
        Dim inputvoltage3 As New DataColumn("Input Voltage", GetType(System.Double))
        dtinverter.Columns.Add(Name3)
        dtinverter.Columns.Add(peak3)
        dtinverter.Columns.Add(mppfrom3)
        dtinverter.Columns.Add(mppto3)
        dtinverter.Columns.Add(eta53)
        dtinverter.Columns.Add(eta103)
        dtinverter.Columns.Add(eta203)
        dtinverter.Columns.Add(eta303)
        dtinverter.Columns.Add(eta503)
        dtinverter.Columns.Add(eta1003)
        dtinverter.Columns.Add(inputvoltage3)
        dtinvauswahl = New DataTable
        Dim Name2 As New DataColumn("Name", GetType(System.String))
        Dim peak2 As New DataColumn("Nominal_Power", GetType(System.Double))
        Dim mppfrom2 As New DataColumn("Mpp from", GetType(System.Double))
        Dim mppto2 As New DataColumn("Mpp to", GetType(System.Double))
        Dim eta52 As New DataColumn("effectiveness_5", GetType(System.Double))
        Dim eta102 As New DataColumn("effectiveness_10", GetType(System.Double))
        Dim eta202 As New DataColumn("effectiveness_20", GetType(System.Double))
        Dim eta302 As New DataColumn("effectiveness_30", GetType(System.Double))
        Dim eta502 As New DataColumn("effectiveness_50", GetType(System.Double))
        Dim eta1002 As New DataColumn("effectiveness_100", GetType(System.Double))
        Dim inputvoltage2 As New DataColumn("Input Voltage", GetType(System.Double))
        dtinvauswahl.Columns.Add(Name2)
        dtinvauswahl.Columns.Add(peak2)
        dtinvauswahl.Columns.Add(mppfrom2)
        dtinvauswahl.Columns.Add(mppto2)
        dtinvauswahl.Columns.Add(eta52)
        dtinvauswahl.Columns.Add(eta102)
        dtinvauswahl.Columns.Add(eta202)
        dtinvauswahl.Columns.Add(eta302)
        dtinvauswahl.Columns.Add(eta502)
        dtinvauswahl.Columns.Add(eta1002)
        dtinvauswahl.Columns.Add(inputvoltage2)


        ' A measurement series keyed by Nummer as UInt64, with Zeit as DateTime, Ptot as Int32 and
        ' Tmes as Double. Ptot is integral, so fractional power values cannot be stored in it.
        dtvergleich1 = New DataTable
        ' This local nummer shadows the module field nummer inside this Sub only. The field is
        ' left untouched.
        Dim nummer As New DataColumn("Nummer", GetType(System.UInt64))
        Dim zeit As New DataColumn("Zeit", GetType(System.DateTime))
        Dim ptot As New DataColumn("Ptot", GetType(System.Int32))
        Dim tmes As New DataColumn("Tmes", GetType(System.Double))
        dtvergleich1.Columns.Add(nummer)
        dtvergleich1.Columns.Add(zeit)
        dtvergleich1.Columns.Add(ptot)
        dtvergleich1.Columns.Add(tmes)

        dtVergleich1Berechnung = New DataTable
        Dim nummer3 As New DataColumn("Nummer", GetType(System.UInt64))
        Dim zeit3 As New DataColumn("Zeit", GetType(System.DateTime))
        Dim ptot3 As New DataColumn("Ptot", GetType(System.Int32))
        Dim tmes3 As New DataColumn("Tmes", GetType(System.Double))
        Dim pmpp3 As New DataColumn("Pmpp", GetType(System.Double))
        Dim I3 As New DataColumn("I", GetType(System.Double))
        Dim U3 As New DataColumn("U", GetType(System.Double))

        dtVergleich1Berechnung.Columns.Add(nummer3)
        dtVergleich1Berechnung.Columns.Add(zeit3)
        dtVergleich1Berechnung.Columns.Add(ptot3)
        dtVergleich1Berechnung.Columns.Add(tmes3)
        dtVergleich1Berechnung.Columns.Add(pmpp3)
        dtVergleich1Berechnung.Columns.Add(I3)
        dtVergleich1Berechnung.Columns.Add(U3)


        ' The second comparison mirrors the first one column for column, so code written for one
        ' series works on the other by swapping tables.
        dtvergleich2 = New DataTable
        Dim nummer2 As New DataColumn("Nummer", GetType(System.UInt64))
        Dim zeit2 As New DataColumn("Zeit", GetType(System.DateTime))
        Dim ptot2 As New DataColumn("Ptot", GetType(System.Int32))
        Dim tmes2 As New DataColumn("Tmes", GetType(System.Double))
        dtvergleich2.Columns.Add(nummer2)
        dtvergleich2.Columns.Add(zeit2)
        dtvergleich2.Columns.Add(ptot2)
        dtvergleich2.Columns.Add(tmes2)

        dtVergleich2Berechnung = New DataTable
        Dim nummer22 As New DataColumn("Nummer", GetType(System.UInt64))
        Dim zeit22 As New DataColumn("Zeit", GetType(System.DateTime))
        Dim ptot22 As New DataColumn("Ptot", GetType(System.Int32))
        Dim tmes22 As New DataColumn("Tmes", GetType(System.Double))
        Dim pmpp22 As New DataColumn("Pmpp", GetType(System.Double))
        Dim I22 As New DataColumn("I", GetType(System.Double))
        Dim U22 As New DataColumn("U", GetType(System.Double))

        dtVergleich2Berechnung.Columns.Add(nummer22)
        dtVergleich2Berechnung.Columns.Add(zeit22)
        dtVergleich2Berechnung.Columns.Add(ptot22)
        dtVergleich2Berechnung.Columns.Add(tmes22)
        dtVergleich2Berechnung.Columns.Add(pmpp22)
        dtVergleich2Berechnung.Columns.Add(I22)
        dtVergleich2Berechnung.Columns.Add(U22)

    End Sub
    ''' <summary>
    ''' Decodes Base64 text and turns each resulting byte into one Char, so byte values 0 to 255 map
    ''' to code points U+0000 to U+00FF rather than being read as UTF-8. For example, "QUI=" gives
    ''' bytes 65 and 66, which become "AB". Text that is not valid Base64 makes FromBase64String
    ''' throw FormatException.
    ''' </summary>
    Public Function P2STr(ByVal text As String) As String
        Dim pass As String
        If text.Length < 1 Then Return Nothing 'leerer Key (kein Kennwortschutz)
        Dim i As Integer
        Dim chararray() As Byte
        For i = 0 To text.Length - 1
            ' Each pass decodes the whole text again, so after the loop chararray simply holds the
            ' decoding of text.
            chararray = Convert.FromBase64String(text)
        Next
        For i = 0 To chararray.Length - 1
            ' pass starts as Nothing. VB's + on strings treats that as empty, so the first byte's
            ' character becomes the start of the result.
            pass = pass + Convert.ToChar(chararray(i))
        Next
        Return pass
    End Function
End Module
