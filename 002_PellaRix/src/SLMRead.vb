' Declares the form that reads a device over a serial port or a USB HID-to-UART bridge: its
' controls, the native entry points of SLABHIDtoUART.dll, and the state that the other methods of
' this partial class share. The HidUart calls follow one order: Open returns a handle through its
' first argument, and the configuration, timeout, flush, read, write and close calls then take
' that handle by value. Values parsed from a telegram are kept as strings, decimals and dates in
' fields, next to DataTables, StreamWriters and counters, so one mutable state exists per form
' instance. Field initializers, including texts looked up with res.Read_ResX, run before the
' constructor calls InitializeComponent.
Imports System.Data
Imports System.IO
Imports System.IO.Ports
Imports ChartFX.WinForms
Imports System.Resources
Imports System.Threading
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SLMRead
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class attach to these components' events with Handles
    ''' clauses; each field stays Nothing until InitializeComponent assigns it.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ReadStart As System.Windows.Forms.Button
    Friend WithEvents cboPorts As System.Windows.Forms.ComboBox
    Friend WithEvents cboBR As System.Windows.Forms.ComboBox
    Friend WithEvents LabelCOMPort As System.Windows.Forms.Label
    Friend WithEvents LabelBaudRate As System.Windows.Forms.Label
    Friend WithEvents ReadResult As System.Windows.Forms.TextBox
    Friend WithEvents btnbeenden As System.Windows.Forms.Button
    Friend WithEvents btnmanulese As System.Windows.Forms.Button
    Friend WithEvents cbübertragung As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnset As System.Windows.Forms.Button
    Friend WithEvents btnreadclock As System.Windows.Forms.Button
    Friend WithEvents Grpmessmodus As System.Windows.Forms.GroupBox
    Friend WithEvents grptemp As System.Windows.Forms.GroupBox
    Friend WithEvents grpintervall As System.Windows.Forms.GroupBox
    Friend WithEvents grpautooff As System.Windows.Forms.GroupBox
    Friend WithEvents grpcelltype As System.Windows.Forms.GroupBox
    Friend WithEvents btnkalib As System.Windows.Forms.Button
    Friend WithEvents rbC As System.Windows.Forms.RadioButton
    Friend WithEvents rbF As System.Windows.Forms.RadioButton
    Friend WithEvents rbdatenlogger As System.Windows.Forms.RadioButton
    Friend WithEvents rbmittel As System.Windows.Forms.RadioButton
    Friend WithEvents rbmaximum As System.Windows.Forms.RadioButton
    Friend WithEvents rb1h As System.Windows.Forms.RadioButton
    Friend WithEvents rb6min As System.Windows.Forms.RadioButton
    Friend WithEvents rb1min As System.Windows.Forms.RadioButton
    Friend WithEvents rb10sec As System.Windows.Forms.RadioButton
    Friend WithEvents rbAutoON As System.Windows.Forms.RadioButton
    Friend WithEvents rbAutoOFF As System.Windows.Forms.RadioButton
    Friend WithEvents rbamorph As System.Windows.Forms.RadioButton
    Friend WithEvents rbpoly As System.Windows.Forms.RadioButton
    Friend WithEvents rbmono As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnmacsuchen As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cbmanuell As System.Windows.Forms.CheckBox
    Friend WithEvents pblesen As System.Windows.Forms.ProgressBar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbmessungstarten As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' DoWork of a BackgroundWorker runs off the UI thread, so code there cannot touch the controls
    ''' directly and has to marshal through Invoke or BeginInvoke, for example with the
    ''' MethodInvoker fields below.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents grpuhr As System.Windows.Forms.GroupBox
    Friend WithEvents grpkali As System.Windows.Forms.GroupBox
    Friend WithEvents grplesen As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblconect As System.Windows.Forms.Label
    Friend WithEvents cbmanu As System.Windows.Forms.CheckBox

    'Insert
    Declare Auto Function HidUart_Reset Lib "SLABHIDtoUART.dll" (ByRef deviceNum As Integer) As Integer
    ''' <summary>
    ''' The library writes the handle of the opened device into the first argument; devNumber
    ''' selects an attached device by index, counted from 0 up to the HidUart_GetNumDevices count
    ''' minus 1, and vid and pid filter the match.
    ''' </summary>
    Declare Auto Function HidUart_Open Lib "SLABHIDtoUART.dll" (ByRef deviceNum As Integer, ByVal devNumber As Integer, ByVal vid As UInt16, ByVal pid As UInt16) As Integer
    ''' <summary>
    ''' offen receives whether the given handle refers to a device that is currently open.
    ''' </summary>
    Declare Auto Function HidUart_IsOpened Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByRef offen As Boolean) As Integer
    ''' <summary>
    ''' The two overloads differ only in the buffer: this one marshals a whole Byte array, and the
    ''' next one passes a single Byte ByRef, so the native side gets the address of that variable or
    ''' array element and sends Byteswrite bytes from there; bytes returns how many were actually
    ''' written.
    ''' </summary>
    Declare Auto Function HidUart_Write Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByVal schreibeBuffer() As Byte, ByVal Byteswrite As Integer, ByRef bytes As Integer) As Integer
    Declare Auto Function HidUart_Write Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByRef schreibeBuffer As Byte, ByVal Byteswrite As Integer, ByRef bytes As Integer) As Integer

    ''' <summary>
    ''' The buffer is ByRef As Byte, so the caller hands over the address of the first byte to fill;
    ''' Bytesread says how many bytes the library may write from that address and bytes returns how
    ''' many it stored.
    ''' </summary>
    Declare Auto Function HidUart_Read Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByRef readBuffer As Byte, ByVal Bytesread As Integer, ByRef bytes As Integer) As Integer
    ''' <summary>
    ''' Sets the line parameters on the bridge: baudrate is in bits per second, and the other four
    ''' arguments are one-byte codes defined by the library.
    ''' </summary>
    Declare Auto Function HidUart_SetUartConfig Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByVal baudrate As Integer, ByVal databits As Byte, ByVal parity As Byte, ByVal stopbits As Byte, ByVal flow As Byte) As Integer
    Declare Auto Function HidUart_GetUartConfig Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByRef baudrate As Integer, ByRef databits As Byte, ByRef parity As Byte, ByRef stopbits As Byte, ByRef flow As Byte) As Integer

    ''' <summary>
    ''' The two Booleans choose which buffer to empty; passing True for both discards pending data
    ''' in both directions, so stale bytes are not read as the reply to the next request.
    ''' </summary>
    Declare Auto Function HidUart_FlushBuffers Lib "SLABHIDtoUART.dll" Alias "HidUart_FlushBuffers" (ByVal deviceNum As Integer, ByVal transmitt As Boolean, ByVal receive As Boolean) As Integer
    Declare Auto Function HidUart_Close Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer) As Integer
    ''' <summary>
    ''' Both timeouts are in milliseconds and bound how long HidUart_Read and HidUart_Write block
    ''' before they return with fewer bytes than asked for.
    ''' </summary>
    Declare Auto Function HidUart_SetTimeouts Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByVal readtimeout As Integer, ByVal writetimeout As Integer) As Integer
    Declare Auto Function HidUart_GetString Lib "SLABHIDtoUART.dll" (ByVal deviceNum As Integer, ByVal vid As UInt16, ByVal pid As UInt16, ByVal deviceString As String, ByVal options As Integer) As Integer
    ''' <summary>
    ''' The first argument receives the number of attached devices. vid and pid are 16-bit
    ''' values taken by value, 0 meaning any; Mono cannot pass Nothing for a String here.
    ''' </summary>
    Declare Auto Function HidUart_GetNumDevices Lib "SLABHIDtoUART.dll" Alias "HidUart_GetNumDevices" (ByRef deviceNum As Integer, ByVal vid As UInt16, ByVal pid As UInt16) As Integer
    ''' <summary>
    ''' Looks up one attached device by index and vid/pid and hands back its vendor and product IDs
    ''' through dvid and dpid.
    ''' </summary>
    Declare Auto Function HidUart_GetAttributes Lib "SLABHIDtoUART.dll" Alias "HidUart_GetAttributes" (ByVal deviceNum As Integer, ByVal vid As Short, ByVal pid As UInt16, ByRef dvid As Integer, ByRef dpid As Integer, ByRef drn As Integer) As Integer

    '    'Variablen für HidUart
    Public usbliest As Boolean = False
    'Insert Ende
    Dim langekette As String
    Public inttelezähler As Integer = 0
    Public count As Integer = 0
    Public intcountalt As Integer = 0 'isrechnernew
    Public inttimercount As Integer = 0
    Public einZeichernvor As Byte 'isrechnernew
    ''' <summary>
    ''' Dim at class level declares a Private field, so c is visible only inside SLMRead and its
    ''' partial parts, unlike the Public counters around it.
    ''' </summary>
    Dim c As Integer = 0
    Public dsnummer As Integer = 1

    'Telegrmmstring anlegen
    Public telegrammdatei As String

    'Tabelle dttelegramme anlegen
    Public dttelegramme As DataTable
    ''' <summary>
    ''' The table and its two columns are only declared here and stay Nothing until they are
    ''' assigned.
    ''' </summary>
    Public spatele As DataColumn
    Public spanummer As DataColumn

    Public dteinlesen As DataTable
    Public dtauswertung As DataTable

    'Strings für die Messwerte
    Public filename As String
    Public Intervall As String
    Public id As String
    Public Version As String
    Public valuecount As String
    Public Start As String
    Public Strom As String
    Public timestamp As String
    Public ptotal As String
    Public temperatur As String
    Public spannung As String
    Public telecounter As String

    Public zeit As String
    Public deviceid As String
    Public versionjahr As String
    Public seriennummer As String
    Public eepromsize As String
    ''' <summary>
    ''' Date fields hold Date.MinValue until assigned, so a comparison against them before they are
    ''' set compares against the earliest possible date.
    ''' </summary>
    Public testdatum As Date

    'für Schwellenwert
    Public aktuelleZeit As Date
    Public startdatum As Date
    Public datumende As Date
    Public notfalltemp As Double = 25.0
    Public notfallptot As Integer = 0 '12-9-12 Double auf Int geändert
    Public aktuellerMonat As Integer
    Public flag As Integer = 0

    'für Abkuerzungen
    Public tmp As String
    Public vers As String

    Public endTage As String
    Public endmonat As String
    Public endminute As String
    Public endsekunde As String

    Public startTage As String
    Public startmonat As String
    Public startjahr As String
    Public startstunde As String
    Public startminute As String
    Public startsekunde As String


    Public intEDsanzahl As Integer
    Public decptotal As Decimal  'Double isrechnernew
    Public dectemperatur As Decimal 'Double isrechnernew
    ''' <summary>
    ''' Decimal keeps base-10 fractions exact; adding 0.1 ten times gives exactly 1.0, where Double
    ''' would give 0.9999999999999999.
    ''' </summary>
    Public zeitbasis As Decimal
    Public Gesamtminuten As Decimal
    'Variablen zur Fortschritt-Anzeige beim EInlesen der Messdaten
    Public sw As StreamWriter
    Public sw2 As StreamWriter
    Public v As Integer = 0
    Public l As Integer = 0

    Public SLMFile As String
    ''' <summary>
    ''' Created with each SLMRead instance as a field initializer, so the same dialog object exists
    ''' before InitializeComponent runs and serves every use within that form.
    ''' </summary>
    Public sfd As New SaveFileDialog


    Private zeile As String

    Public i As Integer


    ''' <summary>
    ''' Held as Integer, the type that HidUart_SetUartConfig takes for baudrate.
    ''' </summary>
    Public baudrate As Integer
    'isrechnernew
    Public merken As Boolean = True

    Public auswahl As String

    Public port As String
    Public boolusb As Boolean = False
    Public boolrs232 As Boolean = False

    Public aktuellesDatum As Date
    Public zahl As Integer = 0

    Public telee As String
    Public telep As String
    Public teles As String


#Region "Darstellung von Informationen auf Controls im Messmodus"
    ''' <summary>
    ''' Each invoker is bound once, while the form is built, to a method of this class, so worker
    ''' code can pass the same delegate to Control.Invoke on every update instead of creating a new
    ''' one each time.
    ''' </summary>
    Public UpdateL As New MethodInvoker(AddressOf updateReadres)
    Public UpdateFORT As New MethodInvoker(AddressOf updatefortschritt)
    Public UpdateL2 As New MethodInvoker(AddressOf updateReadres2)
    Public UpdateL3 As New MethodInvoker(AddressOf updateReadres3)
    Public UpdateLesestart As New MethodInvoker(AddressOf updateReadreslesestart)
    Public Updateschreibe As New MethodInvoker(AddressOf updateReadresschreibe)
    Public Updateverarbeite As New MethodInvoker(AddressOf updateReadresverarbeite)
    'Insert
    Public inmacladen As New MethodInvoker(AddressOf dateiladen)
    Public verbzu As New MethodInvoker(AddressOf verbindungzu)
    'Insert ENde
    Public ende As Integer
#End Region


#Region "Darstellung von Infoemarionen auf Controls im Auslesmodus"
    ''' <summary>
    ''' These texts are looked up once, at construction, with whatever value language holds at that
    ''' moment; changing language later leaves them as they are until a new SLMRead is created.
    ''' </summary>
    Public strlese As String = res.Read_ResX(language, 342)

    Public strlesevorgang As String = res.Read_ResX(language, 387)
    Public strverarbeite As String = res.Read_ResX(language, 388)
    Public strschreibe As String = res.Read_ResX(language, 389)

    Public strÜberfehler1 As String = res.Read_ResX(language, 404)
    Public strÜberfehler2 As String = res.Read_ResX(language, 405)
    Public strÜberfehler3 As String = res.Read_ResX(language, 406)
    Public strÜberfehler4 As String = res.Read_ResX(language, 407)

#End Region

    Private dsanzahl As Double
    Public Thread As System.Threading.Thread
#Region "Darstellung von Informationen auf Controls im Read-Modus"

    ''' <summary>
    ''' These invokers are bound in the same way as the group above, so worker code of the read mode
    ''' can reuse them with Invoke.
    ''' </summary>
    Public UpdateReadINIT As New MethodInvoker(AddressOf ReadstartupdateINIT)
    Public UpdateReadINITERF As New MethodInvoker(AddressOf ReadstartupdateINITERF)
    Public UpdateReadLESE As New MethodInvoker(AddressOf ReadstartupdateLESE)
    Public UpdateReadPROGBAR As New MethodInvoker(AddressOf werterhöhen)

#End Region

    Private test As Boolean

    Public txtlese As String

    Public threadläuft As Boolean = False
    Public intcapa As Integer
    Public Tcount As Integer
    Public dszaehler As Integer = 0
    Public anzeigecounter As Integer = 0

    ''' <summary>
    ''' Starts as DialogResult.None until a dialog result is stored in it.
    ''' </summary>
    Private diaresÜbertragung As DialogResult
    Public boolNochmallesen As Boolean = True



#Region "Variablendeklaration Empfangsbuffer"

    ''' <summary>
    ''' The 11 is the upper bound, not the length: the array holds 12 bytes, indexed 0 to 11.
    ''' </summary>
    Private testbuffer(11) As Byte
    'Definition RXBuffer
    '1
    Private readBuffer As Byte
    '2
    Private readbuffer1 As Byte
    '3
    Private readbuffer2 As Byte
    '4
    Private readBuffer3 As Byte
    '5
    Private readbuffer4 As Byte
    '6
    Private readbuffer5 As Byte
    '7
    Private readBuffer6 As Byte
    '8
    Private readbuffer7 As Byte
    '9
    Private readbuffer8 As Byte
    '10
    Private readbuffer9 As Byte
    '11
    Private readBuffer10 As Byte
    '12
    Private readbuffer11 As Byte
    '13
    Private readbuffer12 As Byte
    '14
    Private readBuffer13 As Byte
    '15
    Private readbuffer14 As Byte
    '16
    Private readbuffer15 As Byte
    '17
    Private readBuffer16 As Byte
    '18
    Private readbuffer17 As Byte
    '19
    Private readbuffer18 As Byte
    '20
    Private readbuffer19 As Byte
    '21
    Private readBuffer20 As Byte
    '22
    Private readbuffer21 As Byte
    '23
    Private readbuffer22 As Byte
    '24
    Private readBuffer23 As Byte
    '25
    Private readbuffer24 As Byte
    '26
    Private readbuffer25 As Byte
    '27
    Private readBuffer26 As Byte
    '28
    Private readbuffer27 As Byte
    '29
    Private readbuffer28 As Byte
    '30
    Private readbuffer29 As Byte
    '31
    Private readBuffer30 As Byte
    '32
    Private readbuffer31 As Byte
    '33
    Private readbuffer32 As Byte
    '34
    Private readBuffer33 As Byte
    '35
    Private readbuffer34 As Byte
    '36
    Private readbuffer35 As Byte
    '37
    Private readBuffer36 As Byte
    '38
    Private readbuffer37 As Byte
    '39
    Private readbuffer38 As Byte
    '40
    Private readbuffer39 As Byte
#End Region

#Region "Variablen für HidUart"
    Private intdeviceID As Integer
    Private NUM As Integer
    Private bytes As Integer
    Public intDST As Integer

#End Region

#Region "Flags für verschiedene Einstellungen"
    Public status As Integer

#End Region

    Public d As Integer = 0

#Region "Char für Weiteren Gebrauch"
    ''' <summary>
    ''' Like the other Dim fields, these 41 strings are Private to the class and start as Nothing,
    ''' so they need a value before string methods are called on them.
    ''' </summary>
    Dim zeichen As String
    Dim zeichen1 As String
    Dim zeichen2 As String
    Dim zeichen3 As String
    Dim zeichen4 As String
    Dim zeichen5 As String
    Dim zeichen6 As String
    Dim zeichen7 As String
    Dim zeichen8 As String
    Dim zeichen9 As String
    Dim zeichenvor As String

    Dim zeichen10 As String
    Dim zeichen11 As String
    Dim zeichen12 As String
    Dim zeichen13 As String
    Dim zeichen14 As String
    Dim zeichen15 As String
    Dim zeichen16 As String
    Dim zeichen17 As String
    Dim zeichen18 As String
    Dim zeichen19 As String

    Dim zeichen20 As String
    Dim zeichen21 As String
    Dim zeichen22 As String
    Dim zeichen23 As String
    Dim zeichen24 As String
    Dim zeichen25 As String
    Dim zeichen26 As String
    Dim zeichen27 As String
    Dim zeichen28 As String
    Dim zeichen29 As String
    Dim zeichen30 As String
    Dim zeichen31 As String
    Dim zeichen32 As String
    Dim zeichen33 As String
    Dim zeichen34 As String
    Dim zeichen35 As String
    Dim zeichen36 As String
    Dim zeichen37 As String
    Dim zeichen38 As String
    Dim zeichen39 As String
#End Region

    ''' <summary>
    ''' InitializeComponent creates the controls and assigns the WithEvents fields; until it
    ''' returns, each control field is Nothing, while the field initializers above have already run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Form releases its window and handles even if disposing the
        ' component container throws.
        Try
            ' When disposing is False the call comes from finalization, and managed objects such
            ' as the container are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
