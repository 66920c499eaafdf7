' Sets up the main form: the constructor gives the working fields their starting values (a print
' document, empty data tables, two tab controls, fixed coefficients, cleared flags, helper forms
' and two fonts) and only then calls InitializeComponent, so these fields already exist when the
' designer code runs. Dispose releases the designer's component container and then the base form.
Imports System
Imports System.Windows.Forms


Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form Designer generierter Code "


#End Region

    Public Sub New()
        MyBase.New()

        PrintDocument = New System.Drawing.Printing.PrintDocument()
        ' These fixed coefficients are assigned once, here, as fractional literals.
        intQualitaet = 3629.0
        intQualitaet_1 = 0.01573
        intQualitaet_2 = 75.4
        intQualitaet_3 = 9611.9
        intQualitaet_4 = 0.14993233
        intAufstellung = 0.08
        table = New System.Data.DataTable()
        dtprojErgeb = New System.Data.DataTable()
        smaltable = New System.Data.DataTable()
        dtausschnitt = New System.Data.DataTable()
        resultPartTable = New System.Data.DataTable()
        resultAllTable = New System.Data.DataTable()
        tabhide = New System.Windows.Forms.TabControl()
        tabvisible = New System.Windows.Forms.TabControl()
        myCulture = currCult
        ' An upper bound of 600 gives each of these two arrays 601 slots, indices 0 through 600.
        tagesbedingung = New Long(600) {}
        datum = New String(600) {}
        pageViewMerker = 0L
        berechnetOK = False
        Anzeigenmerker = False
        sprachenmerker = False
        einlesenOK = False
        boolberechnet = False
        intVerlust1 = 0.0
        intVerlust2 = 0.0
        intVerlust3 = 0.0
        intVerlust4 = 0.0
        intVerlust5 = 0.0
        intVerlust6 = 0.0
        WRVerl = 1.0
        aa = 0
        ' Each helper form is created once per main form instance, not on demand.
        frmeta = New eta_frm()
        frmwr = New WR_frm()
        frminfo = New Info_frm()
        frmreg = New Reg_frm()
        bold = New System.Drawing.Font("Microsoft Sans Serif", 10.0F, System.Drawing.FontStyle.Bold)
        regular = New System.Drawing.Font("Microsoft Sans Serif", 8.0F, System.Drawing.FontStyle.Regular)

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

#Region " Windows Form Designer generated code "

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only explicit disposal touches components, and the Nothing check skips a form that has
        ' no container.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Dispose runs in both cases.
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.

#End Region

    Public WithEvents ChartImpp As SysaVo.ChartFX.Chart
    Public WithEvents Register As System.Windows.Forms.TabControl

End Class
