' Holds the working state and the controls of the main window. Data tables, reusable column
' references, numeric totals and maxima, culture and file-name settings, status flags and
' references to secondary forms are all instance fields, so every method of the class reads and
' writes the same values. Public fields can also be changed by other code that holds the form.
' Controls, timers, dialogs, menus and print documents are declared WithEvents, which lets handler
' methods attach to them with Handles clauses. Until code assigns them, reference fields are
' Nothing, numbers are zero and Boolean flags are False.
Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.SystemIcons
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Globalization.CultureInfo
Imports System.Data
Imports System.Data.OleDb
Imports SysaVo.ChartFX
Imports System.Math
Imports System.String
Imports System.Threading
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents binding lets methods with a Handles clause on this field receive its BeginPrint,
    ''' PrintPage and EndPrint events; assigning a new instance to the field moves those handlers to
    ''' the new object.
    ''' </summary>
    Friend WithEvents PrintDocument As System.Drawing.Printing.PrintDocument

#Region "Globaledeklarationen"

    ''' <summary>
    ''' Declared as Double despite its prefix, so it can hold fractional values; whole-number
    ''' markers such as 0 or 1 are stored exactly, so equality tests against them stay reliable
    ''' while only whole numbers are assigned.
    ''' </summary>
    Public intQualitaet As Double                           'merker für beide eingabefälle(ungprüft=0, kleiner2%Fehler=1...)
    Public intQualitaet_1 As Double                         'merker wenn Zahl denn Wert für Pult aufbauen...
    Public intQualitaet_2 As Double
    Public intQualitaet_3 As Double
    Public intQualitaet_4 As Double
    Public intAufstellung As Double
    ''' <summary>
    ''' As Int32 it keeps whole numbers only; where an implicit conversion from Double is allowed,
    ''' Visual Basic rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4, rather than
    ''' truncating.
    ''' </summary>
    Public intPpeak As Int32                                'Pmax der Installation Vorgabe Pult(NumPpeak) oder berechnung
    Public intUpeak As Int32                                'Umax der installation
    ''' <summary>
    ''' Long is 64-bit, so counts far beyond the Int32 limit of 2,147,483,647 fit without overflow.
    ''' </summary>
    Public intervall As Long
    ''' <summary>
    ''' Like every DataTable field here, this starts as Nothing; reading Rows or Columns before a
    ''' table is assigned raises a NullReferenceException.
    ''' </summary>
    Public table As DataTable
    Public dttest As DataTable                              'table für grenzwertberechnung
    Public dtprojErgeb As DataTable                         'Tabelle für die Ergebnisse der Projektrechnung
    Public smaltable As DataTable
    Public dtausschnitt As DataTable                        'Tabelle für die Datenauswertung unter beachtung der ausschnitte
    Public resultPartTable As DataTable
    Public resultAllTable As DataTable

    ''' <summary>
    ''' ADO.NET lets a DataColumn belong to only one DataTable at a time; adding an instance that is
    ''' already in another table throws ArgumentException, so a column held in one of these fields
    ''' can go into a second table only after it is removed from the first or the field gets a new
    ''' instance.
    ''' </summary>
    Public spaNr As DataColumn                              'Definieren alle Spalten inhalte für den spalten namen einer neuen Tabelle
    Public spaZeit As DataColumn
    Public spaPtot As DataColumn
    Public spa1E1 As DataColumn
    Public spa1E2 As DataColumn
    Public spa1E3 As DataColumn
    Public spa2E1 As DataColumn
    Public spa2E2 As DataColumn
    Public spa2E3 As DataColumn
    Public spaTmes As DataColumn
    Public spa1test As DataColumn
    Public spaTmod As DataColumn
    Public spaPmpp As DataColumn
    Public spaUmpp As DataColumn
    Public spaImpp As DataColumn
    Public spaEta As DataColumn
    Public spaPmppV As DataColumn
    Public spaInvPower As DataColumn
    Public spaNrs As DataColumn
    Public spaZeits As DataColumn
    Public spaPtots As DataColumn
    Public spaTmess As DataColumn
    Public spaTmods As DataColumn
    Public spaPmpps As DataColumn
    Public spaUmpps As DataColumn
    Public spaImpps As DataColumn
    Public spaEtas As DataColumn
    Public spaPmppVs As DataColumn
    Public spa1Name As DataColumn
    Public spa1Gesamt As DataColumn
    Public spa1Average As DataColumn
    Public spa1Maximum As DataColumn
    Public spa1Einheit As DataColumn
    Public spa2Name As DataColumn
    Public spa2Gesamt As DataColumn
    Public spa2Einheit1 As DataColumn
    Public spa2Einheit2 As DataColumn
    Public spa2Average As DataColumn
    Public spa2Maximum As DataColumn
    Public spa2Einheit As DataColumn
    Public spaFtmes As DataColumn
    Public spaFtmod As DataColumn
    Public spaInvStatus As DataColumn
    ''' <summary>
    ''' String fields start as Nothing, not as an empty string; Visual Basic's Len and = ""
    ''' comparisons treat Nothing as empty, while calling an instance method such as Trim on it
    ''' throws.
    ''' </summary>
    Public strDateiname As String                           ' 30.06.2010 public
    Public strDateinameWR As String
    Public strAufstellung As String
    Public strqualitaet As String
    Public zeilenString As String

    Public strProjekt As String                             'Dateiname für open  und save Bereich
    Public dateiProjekt As String                           'Dateiname für open  und save Bereich

    ''' <summary>
    ''' A CultureInfo controls number parsing and formatting: "1,5" parsed with a German culture
    ''' gives 1.5, but with an English culture the comma is read as a group separator and gives 15,
    ''' so the culture used has to match the format of the text being read.
    ''' </summary>
    Public currCult As System.Globalization.CultureInfo       'zulesende Formatdeklaration
    Public myCulture As System.Globalization.CultureInfo      'zulesende Formatdeklaration
    ''' <summary>
    ''' Array fields start as Nothing with no elements; they need ReDim or an assignment before any
    ''' index is used, and ReDim without Preserve clears entries already there.
    ''' </summary>
    Public tagesbedingung() As Long                          'Anzahl der Tage
    Public datum() As String
    ''' <summary>
    ''' DateTime is a value type, so until assigned these hold DateTime.MinValue rather than
    ''' Nothing.
    ''' </summary>
    Public startZeit As System.DateTime                      'Anfangszeit der Datei
    Public strendedatum As String                            'erniedrig
    Public etag As String
    Public emonat As String
    Public ejahr As String
    Public endedat As System.DateTime
    Public endezeit As System.DateTime
    ''' <summary>
    ''' A Bitmap wraps an unmanaged GDI+ image; when the field is replaced, the old bitmap's memory
    ''' is released only through Dispose or, later, its finalizer.
    ''' </summary>
    Public bild As System.Drawing.Bitmap
    Public obitmap As System.Drawing.Bitmap
    ''' <summary>
    ''' Counters are Long and start at zero when the form is constructed.
    ''' </summary>
    Public dayCounter As Long
    Public pageCounter As Long                              '25.07.12
    Public StartCount As Long
    Public EndCount As Long
    Public pageViewMerker As Long
    ''' <summary>
    ''' Boolean fields start as False when the form is constructed, so each flag in this group reads
    ''' as not yet done until code sets it.
    ''' </summary>
    Public berechnetOK As Boolean                           'Merker zur freischaltung der weiteren Tabs
    Public Anzeigenmerker As Boolean
    '16.08.12
    Public tabhide As TabControl
    Public tabvisible As TabControl
    '16.08.12 je nach sprachauswahl

    Public sprachenmerker As Boolean                         'Merker zur freischaltung der Sprachform
    Public einlesenOK As Boolean
    Public zeitregOK As Boolean
    Public Ggeszeit As Boolean
    Public Mmonat As Boolean
    Public Wwoche As Boolean
    Public Ttag As Boolean
    Public boolberechnet As Boolean                         'Variable die deklariert ob die erste Berechnung bereits durchgeführt wurde 07.05.2013

    ''' <summary>
    ''' Double fields start at 0.0; Double division by zero gives no exception, so 0.0 / 0.0 yields
    ''' NaN and 5.0 / 0.0 yields Infinity.
    ''' </summary>
    Public pmppZ As Double
    Public pmppZs As Double
    Public pmppVZ As Double
    Public pmppVMax As Double
    Public pmppVZs As Double
    Public intVerlust1 As Double                            'Zuweisung für Verlust ignorieren oder setzen
    Public intVerlust2 As Double
    Public intVerlust3 As Double
    Public intVerlust4 As Double
    Public intVerlust5 As Double
    Public intVerlust6 As Double

    Public imppZ As Double
    Public tmodZ As Double
    Public pmppMax As Double
    Public imppMax As Double
    Public tmodMax As Double
    Public mintmes As Double
    Public minfmes As Double
    Public mintmod As Double
    Public minfmod As Double
    Public ptotZ As Double
    Public ptotMax As Double
    Public tmesZ As Double
    Public tmesMax As Double
    Public FtmodZ As Double
    Public FtmesZ As Double
    Public WRVerl As Double
    Public aa As Int16
    ''' <summary>
    ''' Single keeps about seven significant digits, so assigning a Double such as 1234.56789 stores
    ''' roughly 1234.568; values moved between these and the Double fields can differ in the last
    ''' digits.
    ''' </summary>
    Public maxFtmes As Single
    Public maxFtmod As Single
    Public maxumpp As Single
    Public maxtemp As Double
    Public maxptot As Double
    Public alphaU As Double
    Public alphaI As Double

    '11.10.2012 neuer pfad:

    Public aktuellerpfad As String                          '11.10.2012

    ''' <summary>
    ''' These hold references to other form classes and start as Nothing; a form shown with Show is
    ''' disposed when it is closed, so a closed instance cannot be shown again and a new one is
    ''' needed.
    ''' </summary>
    Public frmeta As eta_frm                                'benötigte Klassen für eigene Datentypen
    Public frmwr As WR_frm
    Public frminfo As Info_frm
    Public frmreg As Reg_frm
    Public aU As Double
    ''' <summary>
    ''' StreamWriter buffers text, so output reaches the file only after Flush, Close or Dispose,
    ''' and the underlying file stays open while the writer is held in this field.
    ''' </summary>
    Public sw As StreamWriter
    Public csvstring As String


    Public intAufloesungHoch As Integer
    Public intaufloesungBreit As Integer
    Public intaufloesungGesamt As Integer

    'Globaler string zum merker der Projekt Chartauswahl
    Public chcString As String
    Public chcStringa As String
    Public chc1String As String
    'Varibalen Startzeit für kurve
    Public vergleich1Starttag As Date                   'deklarieren der Variablen Startzeitdate einer zweiten Kurve für den 1.Vergleich
    Public vergleich2Starttag As Date                     'deklarieren der Variablen Startzeitdate einer zweiten Kurve für den 1.Vergleich
    'Globale definition der Text im Statuspanel
    Public bold As Font
    Public dbltmp1 As Double                            '26.01.2014 für Logarithmus
    Public dbltmp2 As Double

    Public regular As Drawing.Font
#End Region
    ''' <summary>
    ''' SymmetricAlgorithm is abstract, so this field must hold a concrete instance from Create or a
    ''' derived class; that object carries its own Key and IV, and both must be the same for
    ''' encryption and decryption.
    ''' </summary>
    Private mCSP As System.Security.Cryptography.SymmetricAlgorithm
    Friend WithEvents menOptTempCels As System.Windows.Forms.MenuItem
    Friend WithEvents MenOptTempFahr As System.Windows.Forms.MenuItem
    Friend WithEvents btnMeltevo_auslesen As System.Windows.Forms.Button
    ''' <summary>
    ''' Dim at class level declares a Private field, visible only inside this class.
    ''' </summary>
    Dim MacNo As String
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents Tabinfo As System.Windows.Forms.TabPage
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents lblgelesen As System.Windows.Forms.Label
    Friend WithEvents lblberechnet As System.Windows.Forms.Label
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' RadioButtons with AutoCheck enabled uncheck their siblings in the same parent container, so
    ''' only one of those sharing a parent is checked at a time.
    ''' </summary>
    Friend WithEvents rad10 As System.Windows.Forms.RadioButton
    Friend WithEvents rad5 As System.Windows.Forms.RadioButton
    Friend WithEvents rad2 As System.Windows.Forms.RadioButton
    Friend WithEvents radalle As System.Windows.Forms.RadioButton
    Friend WithEvents grpanzeigeds As System.Windows.Forms.GroupBox
    Friend WithEvents btnausschnitt As System.Windows.Forms.Button
    Friend WithEvents rad100 As System.Windows.Forms.RadioButton
    Friend WithEvents tabdb As System.Windows.Forms.TabPage
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents cbhersteller As System.Windows.Forms.ComboBox
    Friend WithEvents Cbartsuche As System.Windows.Forms.ComboBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents cbleistungsuche As System.Windows.Forms.ComboBox
    Friend WithEvents dgvdb As System.Windows.Forms.DataGridView
    Friend WithEvents dgvauswahl As System.Windows.Forms.DataGridView
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox12 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox13 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox14 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox15 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox16 As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents dbinverter As System.Windows.Forms.TabPage
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents cbinverterhersteller As System.Windows.Forms.ComboBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents dgvinverterauswahl As System.Windows.Forms.DataGridView
    Friend WithEvents dgvinverter As System.Windows.Forms.DataGridView
    Friend WithEvents cbinvLeistung As System.Windows.Forms.ComboBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents tabcalc As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Setting Value on a ProgressBar outside its Minimum to Maximum range throws
    ''' ArgumentOutOfRangeException, so computed progress has to stay within that range.
    ''' </summary>
    Friend WithEvents Fortschrittsleiste As System.Windows.Forms.ProgressBar
    Friend WithEvents btnBerechnung As System.Windows.Forms.Button
    Friend WithEvents pbdateiladen As System.Windows.Forms.ProgressBar
    Friend WithEvents pbmodul As System.Windows.Forms.ProgressBar
    Friend WithEvents pbinverter As System.Windows.Forms.ProgressBar
    Friend WithEvents btnproopen As System.Windows.Forms.Button
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents cbvoc As System.Windows.Forms.ComboBox
    Friend WithEvents cbisc As System.Windows.Forms.ComboBox
    Friend WithEvents cbeingangsspannung As System.Windows.Forms.ComboBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents btnnexteingabe As System.Windows.Forms.Button
    Friend WithEvents btnpremodul As System.Windows.Forms.Button
    Friend WithEvents btnnextmodul As System.Windows.Forms.Button
    Friend WithEvents btnpreinverter As System.Windows.Forms.Button
    Friend WithEvents btnnextinverter As System.Windows.Forms.Button
    Friend WithEvents btnprecalc As System.Windows.Forms.Button
    ''' <summary>
    ''' Each PrintDocument raises its own PrintPage events; a handler that sets HasMorePages to True
    ''' is called again for the next page, and printing ends once it stays False.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents TabinsertDB As System.Windows.Forms.TabPage
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents btnInsertInverter As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btnInsertModul As System.Windows.Forms.Button
    Friend WithEvents txtModulManufacturer As System.Windows.Forms.TextBox
    Friend WithEvents txtModulName As System.Windows.Forms.TextBox
    Friend WithEvents lblinvmppTo As System.Windows.Forms.Label
    Friend WithEvents lblinvInputVoltage As System.Windows.Forms.Label
    Friend WithEvents lblinveff5 As System.Windows.Forms.Label
    Friend WithEvents lblinveff10 As System.Windows.Forms.Label
    Friend WithEvents lblinveff20 As System.Windows.Forms.Label
    Friend WithEvents lblinveff30 As System.Windows.Forms.Label
    Friend WithEvents lblinveff50 As System.Windows.Forms.Label
    Friend WithEvents lblinveff100 As System.Windows.Forms.Label
    Friend WithEvents lblinvhersteller As System.Windows.Forms.Label
    Friend WithEvents lblinvNomPower As System.Windows.Forms.Label
    Friend WithEvents lblivMppFrom As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents lblinvname As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents cbModulCellType As System.Windows.Forms.ComboBox
    Friend WithEvents lblModuleff As System.Windows.Forms.Label
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents grpVerluste As System.Windows.Forms.GroupBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tboVerlustall As System.Windows.Forms.TextBox
    Friend WithEvents lblGesamtVerlust As System.Windows.Forms.Label
    Friend WithEvents lblWRVerluste As System.Windows.Forms.Label
    Friend WithEvents lblKabelVerluste As System.Windows.Forms.Label
    Friend WithEvents lblACVerluste As System.Windows.Forms.Label
    Friend WithEvents lblMissmatching As System.Windows.Forms.Label
    Friend WithEvents lblModultoleranz As System.Windows.Forms.Label
    ''' <summary>
    ''' This DataGrid, like dgSmaltable2 and dgResultPartTable below, is the older grid control,
    ''' separate from the DataGridView fields above; it shows whatever is given through DataSource
    ''' or SetDataBinding.
    ''' </summary>
    Friend WithEvents dgprojDaten As System.Windows.Forms.DataGrid
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GrpQualitaet As System.Windows.Forms.GroupBox
    Friend WithEvents grpAufstellung As System.Windows.Forms.GroupBox
    Friend WithEvents radAUFfrei As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A NumericUpDown's Value is a Decimal held between Minimum and Maximum; assigning a value
    ''' outside that range raises ArgumentOutOfRangeException, and DecimalPlaces sets how many
    ''' fractional digits are shown.
    ''' </summary>
    Friend WithEvents numinsertModulleng As System.Windows.Forms.NumericUpDown
    Friend WithEvents numinsertModulcoecurr As System.Windows.Forms.NumericUpDown
    Friend WithEvents numinsertModulcoevolt As System.Windows.Forms.NumericUpDown
    Friend WithEvents numinsertModulvoc As System.Windows.Forms.NumericUpDown
    Friend WithEvents numinsertModulisc As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' Although named like text boxes, these are NumericUpDown controls, so their input comes from
    ''' the Decimal Value rather than from parsing Text.
    ''' </summary>
    Friend WithEvents txtInvEff100 As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtInvEff50 As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtInvEff30 As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtInvEff20 As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtInvEff10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtInvEff5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents numInvInputV As System.Windows.Forms.NumericUpDown
    Friend WithEvents numInvMppto As System.Windows.Forms.NumericUpDown
    Friend WithEvents numInvMppfrom As System.Windows.Forms.NumericUpDown
    Friend WithEvents numinvnomPower As System.Windows.Forms.NumericUpDown
    Public ftmod As Double                                  'Globals 28.04.2013
#Region "Form Designer"

    ''' <summary>
    ''' In the Windows Forms designer pattern this container collects non-visual components, so they
    ''' are disposed together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#Region "komponenten Deklaration"


    ''' <summary>
    ''' A StatusBar draws its StatusBarPanels only while ShowPanels is True; otherwise it shows its
    ''' own Text alone.
    ''' </summary>
    Friend WithEvents txtabgelesen As System.Windows.Forms.StatusBar
    Friend WithEvents status_Programmfortschritt As System.Windows.Forms.StatusBarPanel
    Friend WithEvents status_PVQualität As System.Windows.Forms.StatusBarPanel
    Friend WithEvents status_PVAufstellung As System.Windows.Forms.StatusBarPanel
    Friend WithEvents status_PVPvorgabe As System.Windows.Forms.StatusBarPanel
    Friend WithEvents status_PVUvorgabe As System.Windows.Forms.StatusBarPanel
    Friend WithEvents status_Zeit As System.Windows.Forms.StatusBarPanel
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread through the message loop, so Tick handlers
    ''' can touch controls directly, but a long handler stalls the window and delays later ticks.
    ''' </summary>
    Friend WithEvents tmrStartLaden As System.Windows.Forms.Timer
    ''' <summary>
    ''' FileName holds the chosen file only when ShowDialog returns DialogResult.OK; on Cancel it
    ''' keeps whatever value it had before.
    ''' </summary>
    Friend WithEvents NeuDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tmrBerechnung As System.Windows.Forms.Timer
    Friend WithEvents lblSMesszeitraum As System.Windows.Forms.Label
    Friend WithEvents lblMesszeitraum As System.Windows.Forms.Label
    Friend WithEvents btnRwd As System.Windows.Forms.Button
    Friend WithEvents btnFwd As System.Windows.Forms.Button
    ''' <summary>
    ''' One ToolTip component serves many controls, each control's text being registered through
    ''' SetToolTip.
    ''' </summary>
    Friend WithEvents alleToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents tabEingabe As System.Windows.Forms.TabPage
    Friend WithEvents lblStatus_Anzeige As System.Windows.Forms.Label
    Friend WithEvents btnMesswerte_einlesen As System.Windows.Forms.Button
    Friend WithEvents tabWerte As System.Windows.Forms.TabPage
    Friend WithEvents dgSmaltable2 As System.Windows.Forms.DataGrid
    Friend WithEvents SaveTableDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnTablespeichern As System.Windows.Forms.Button
    Friend WithEvents Wertefortschritt As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' A MainMenu appears on the window only once it is assigned to the form's Menu property.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents menProj As System.Windows.Forms.MenuItem
    Friend WithEvents menProjOff As System.Windows.Forms.MenuItem
    Friend WithEvents menProjSpei As System.Windows.Forms.MenuItem
    Friend WithEvents menAnz As System.Windows.Forms.MenuItem
    Friend WithEvents menAnzgesZeit As System.Windows.Forms.MenuItem
    Friend WithEvents menAnzMonat As System.Windows.Forms.MenuItem
    Friend WithEvents menAnzWoche As System.Windows.Forms.MenuItem
    Friend WithEvents menAnzTag As System.Windows.Forms.MenuItem
    Friend WithEvents menOpt As System.Windows.Forms.MenuItem
    Friend WithEvents menOptSprDe As System.Windows.Forms.MenuItem
    Friend WithEvents menOptSprEs As System.Windows.Forms.MenuItem
    Friend WithEvents menOptSprFr As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A SaveFileDialog asks before overwriting an existing file while OverwritePrompt is True,
    ''' which is its default.
    ''' </summary>
    Friend WithEvents SaveProjekt As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenProjekt As System.Windows.Forms.OpenFileDialog
    Friend WithEvents menKen As System.Windows.Forms.MenuItem
    Friend WithEvents menKenModul As System.Windows.Forms.MenuItem
    Friend WithEvents MenKenWR As System.Windows.Forms.MenuItem
    Friend WithEvents tmrBerechnung1 As System.Windows.Forms.Timer
    Friend WithEvents dgResultPartTable As System.Windows.Forms.DataGrid

    Friend WithEvents GrpAxe2 As System.Windows.Forms.GroupBox
    Friend WithEvents ChcImpp As System.Windows.Forms.CheckBox

#End Region
#End Region

End Class
