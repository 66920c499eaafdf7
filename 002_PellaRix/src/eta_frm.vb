' Lets the user pick how module efficiency varies with irradiance and how many modules per string
' and strings the array uses, then writes the result to shared program-wide variables. Load builds
' several tables and binds them to grids: the module data, a one-row array configuration, and a
' 200-row curve table with efficiency at 5 W/m² steps from 5 to 1000. The curve table holds three
' fixed curves and one user-defined curve, and a line chart draws them. On load, the setting
' string strdyneta restores the preset or the slider and count values. The confirm buttons rewrite
' it, together with the dbldyneta array and the module electrical values taken from configsatz.
' The Formloaded field gates the event handlers, so control changes made during setup do not
' trigger recalculation or enable buttons, and user curves can be saved to and loaded from a
' one-line file in the same format as strdyneta.
Imports SysaVo.ChartFX
Imports System.Globalization
Imports System.IO


Public Class eta_frm
    ''' <summary>
    ''' Curve table. Columns 0 to 3 hold the high, middle, low and user-defined curves in percent,
    ''' and column 4, Nr., holds the irradiance. Kennlinie_erstellen fills 200 rows, where row r
    ''' stands for 5·(r+1) W/m², and every other method addresses the table by row and column
    ''' position.
    ''' </summary>
    Dim etakTabelle As New DataTable
    ''' <summary>
    ''' Setup stage read by the event handlers: 0 before Load, 1 while Load builds the tables or
    ''' while a tab switch runs, 2 when idle. The count handlers react at 1 or 2, but the slider and
    ''' preset handlers react only at 2.
    ''' </summary>
    Dim Formloaded As Integer = 0
    ''' <summary>
    ''' The single row added to dtconfig that describes the whole array. configtabelle creates it,
    ''' modulkonfig rescales it, and the confirm buttons copy it back into the shared module
    ''' variables.
    ''' </summary>
    Public configsatz As DataRow
    Public strCBOLANG As String
    Public language As String
    Dim currCult As System.Globalization.CultureInfo
    Dim myCulture As Globalization.CultureInfo = currCult
    Public kennlinieOk As Boolean
    Public berechnenmehrmals As Boolean 'in main sub aufrufen auf berechneten wert setzen
    Public berechnenmehrmalsWR As Boolean
    Dim sprachenmerker As Boolean = False
    ''' <summary>
    ''' Sets the current thread culture from strCBOLANG. The CDec and CInt conversions and the
    ''' string concatenations used for strdyneta and the labels then format and parse numbers with
    ''' that culture.
    ''' </summary>
    Public Sub read_Language()
        currCult = New System.Globalization.CultureInfo(strCBOLANG)
        System.Threading.Thread.CurrentThread.CurrentCulture = currCult
    End Sub
    ''' <summary>
    ''' Localises the captions, builds the grids, tables and chart, restores the last setting from
    ''' strdyneta and draws the user curve. The order matters: configsatz must exist before the
    ''' count controls change, etakTabelle needs its columns before Kennlinie_erstellen adds rows,
    ''' and the rows must exist before erstelleEtakennliniec writes column 3 by index.
    ''' </summary>
    Private Sub eta_frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The language code comes from whichever language menu item is checked on the main form;
        ' if none is checked, language keeps its previous value.
        If frmPellaRix.menOptSprEn.Checked Then
            language = "gb"
        ElseIf frmPellaRix.menOptSprDe.Checked Then
            language = "de"
        ElseIf frmPellaRix.menOptSprFr.Checked Then
            language = "fr"
        ElseIf frmPellaRix.menOptSprEs.Checked Then
            language = "es"
        ElseIf frmPellaRix.menOptSprIt.Checked Then
            language = "it"
        End If
        ' Captions are read from the resource reader by numeric id for the chosen language.
        TabPage3.Text = res.Read_ResX(language, 558)
        TabPage4.Text = res.Read_ResX(language, 559)
        dgAuswahl.CaptionText = res.Read_ResX(language, 560)
        lblModule_s.Text = res.Read_ResX(language, 453)
        lblModule_n.Text = res.Read_ResX(language, 454)
        lblModule_g.Text = res.Read_ResX(language, 561)
        dgconfig.CaptionText = res.Read_ResX(language, 562)
        btnCancelEta.Text = res.Read_ResX(language, 563)
        btnCloseEta.Text = res.Read_ResX(language, 575)
        TabPage1.Text = res.Read_ResX(language, 564)
        TabPage2.Text = res.Read_ResX(language, 565)
        GroupBox1.Text = res.Read_ResX(language, 566)
        Label2.Text = res.Read_ResX(language, 567)
        RB_high.Text = res.Read_ResX(language, 568)
        RB_middel.Text = res.Read_ResX(language, 569)
        RB_low.Text = res.Read_ResX(language, 570)
        lbl_Info.Text = res.Read_ResX(language, 572)
        dgEtak.CaptionText = res.Read_ResX(language, 573)
        ' Stage 1 lets the NumericMn and NumericSn changes made inside configtabelle call
        ' modulkonfig, while the slider and preset handlers stay inactive until stage 2.
        Formloaded = 1

        auswahltabelle()
        configtabelle()
        configtoDataView()
        etatabelle()
        Kennlinie_erstellen()
        etacharterstellen()

        ' strdyneta holds either a preset form 'k;Mn;Sn', with k being 0, 1 or 2 for the high,
        ' middle or low curve, or the user form 'B;Q;Max;Min;Mn;Sn' written by the confirm
        ' buttons. Example: '1;2;3' checks the middle curve and sets 2 modules per string and 3
        ' strings.
        Try
            Dim strEtaarray() As String = strdyneta.Split(";"c)
            If strEtaarray(0) = "0" Then
                RB_high.Checked = True
                NumericMn.Value = CDec(strEtaarray(1))
                NumericSn.Value = CDec(strEtaarray(2))
            ElseIf strEtaarray(0) = "1" Then
                RB_middel.Checked = True
                NumericMn.Value = CDec(strEtaarray(1))
                NumericSn.Value = CDec(strEtaarray(2))
            ElseIf strEtaarray(0) = "2" Then
                RB_low.Checked = True
                NumericMn.Value = CDec(strEtaarray(1))
                NumericSn.Value = CDec(strEtaarray(2))
            Else
                Try
                    TrackBarQ.Value = CInt(strEtaarray(1))
                    TrackBarMax.Value = CInt(strEtaarray(2))
                    TrackBarMin.Value = CInt(strEtaarray(3))
                    NumericMn.Value = CDec(strEtaarray(4))
                    NumericSn.Value = CDec(strEtaarray(5))
                    ' If this changes the selected tab, it raises
                    ' TabControl2_SelectedIndexChanged, which ends with Formloaded set to 2 even
                    ' though Load is still running.
                    TabControl2.SelectTab(1)
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception
            ' Reached when strdyneta is Nothing, or when a preset string lacks a field or holds an
            ' unparsable number. The middle curve with one module and one string is then used.
            RB_middel.Checked = True
            NumericMn.Value = 1
            NumericSn.Value = 1
        End Try
        ' The slider handlers only recompute at stage 2, so the user curve is built here once from
        ' whatever slider values were restored.
        erstelleEtakennliniec()
        ' From here on, slider, preset and tab changes made by the user recompute the curve and
        ' enable the confirm button.
        Formloaded = 2
    End Sub
    ''' <summary>
    ''' Lays out the controls relative to the form size using fixed pixel offsets. It hides the
    ''' chart, the configuration grid, the picture and the curve table when the space left for them
    ''' falls below set limits. Nothing changes while the form is minimized.
    ''' </summary>
    Private Sub eta_frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If Not Me.WindowState = FormWindowState.Minimized Then
            TabControl1.Width = Me.Width - 13
            TabControl1.Height = Me.Height - 37
            etachart.Width = Me.Width - 460
            etachart.Height = Me.Height - 180
            ' Example: a form 600 pixels wide gives a chart width of 140, which is below 200, so
            ' the chart is hidden.
            If etachart.Width < 200 Or etachart.Height < 200 Then
                etachart.Visible = False
            Else
                etachart.Visible = True
            End If
            ' Button1 and Button2 take the same positions as btnCloseEta and btnCancelEta.
            btnCloseEta.Location = New System.Drawing.Point(Me.Width - 391, Me.Height - 120)
            btnCancelEta.Location = New System.Drawing.Point(Me.Width - 208, Me.Height - 120)
            Button1.Location = New System.Drawing.Point(Me.Width - 391, Me.Height - 120)
            Button2.Location = New System.Drawing.Point(Me.Width - 208, Me.Height - 120)
            dgAuswahl.Width = Me.Width - 21
            dgconfig.Width = Me.Width - 21
            dgconfig.Location = New System.Drawing.Point(0, Me.Height - 221)
            If Me.Height < 290 Then
                dgconfig.Visible = False
            Else
                dgconfig.Visible = True
            End If
            'PictureBox1
            If Me.Width < 780 Then
                ' Below 780 pixels the picture only narrows and keeps its location. From 780 on,
                ' it is pinned 587 pixels from the right edge at a fixed width of 474.
                PictureBox1.Width = Me.Width - 290
            Else
                PictureBox1.Location = New System.Drawing.Point(Me.Width - 587, 75)
                PictureBox1.Width = 474
            End If
            If Me.Height < 580 Then
                PictureBox1.Height = Me.Height - 257
            Else
                PictureBox1.Height = 303
            End If
            If Me.Height < 400 Or Me.Width < 500 Then
                PictureBox1.Visible = False
            Else
                PictureBox1.Visible = True
            End If
            'dgEtak
            dgEtak.Height = Me.Height - 385
            ' Example: a height of 450 gives a table height of 65, which is under 75, so the curve
            ' table is hidden.
            If Me.Width < 813 Or dgEtak.Height < 75 Then
                dgEtak.Visible = False
            Else
                dgEtak.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closes without touching strdyneta, dbldyneta or the shared module variables.
    ''' </summary>
    Private Sub btnCancelEta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelEta.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Encodes the current choice into strdyneta, copies the chosen curve column into dbldyneta,
    ''' copies the configuration row into the shared module variables, and then closes the form.
    ''' </summary>
    Private Sub btnCloseEta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim zeile As Integer
        ' zeile selects the etakTabelle column: 3 for the user curve, otherwise 0, 1 or 2 for the
        ' checked preset. If no preset is checked, zeile stays 0 and strdyneta keeps its previous
        ' value.
        If TabControl2.SelectedIndex = 1 Then 'Benutzerdefinierte Kennlinie
            zeile = 3
            strdyneta = "B;" & TrackBarQ.Value.ToString & ";" & TrackBarMax.Value.ToString & ";" & TrackBarMin.Value.ToString & ";" & NumericMn.Value & ";" & NumericSn.Value
        Else
            If RB_high.Checked Then
                zeile = 0
                strdyneta = zeile.ToString & ";" & NumericMn.Value & ";" & NumericSn.Value
            ElseIf RB_middel.Checked Then
                zeile = 1
                strdyneta = zeile.ToString & ";" & NumericMn.Value & ";" & NumericSn.Value
            ElseIf RB_low.Checked Then
                zeile = 2
                strdyneta = zeile.ToString & ";" & NumericMn.Value & ";" & NumericSn.Value
            End If
        End If
        ' Each entry becomes the curve value relative to the module efficiency, in percent.
        ' Example: module efficiency 15 and a row value of 12 give 12 · 100 / 15 = 80. dblmoduleta
        ' is read before it is reloaded below, but configtabelle copied this same value into
        ' configsatz. Rows 0 to dbldyneta.Length − 1 are read, so the array must not be longer
        ' than the 200 table rows.
        For i As Integer = 0 To (dbldyneta.Length - 1)
            dbldyneta(i) = CDbl(etakTabelle.Rows(i).Item(zeile) * (100 / dblmoduleta))
        Next
        ' configsatz holds the values rescaled by modulkonfig, so the shared variables receive the
        ' array totals for the chosen counts.
        dblmodulUmpp = configsatz.Item("Vmpp")   'Vpmax
        dblmodulImpp = configsatz.Item("Impp")    'Ipmax
        dblmodulUoc = configsatz.Item("Voc")
        dblmodulisc = configsatz.Item("Isc")
        dblmodulPmpp = configsatz.Item("Nominal_Power")
        dblmoduleta = configsatz.Item("Efficiency in %")
        ' lblModule_txt holds the product Sn · Mn written by configtabelle or modulkonfig.
        intmodulanzahl = CInt(lblModule_txt.Text)
        intAnzModulString = Convert.ToInt32(NumericMn.Value)
        intAnzString = Convert.ToInt32(NumericSn.Value)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Defines the five columns of etakTabelle and the grid style that shows them. Nr. is added
    ''' last so the four curves sit at indices 0 to 3, which Kennlinie_erstellen,
    ''' erstelleEtakennliniec and the confirm buttons address by position. The chart setup refers to
    ''' Nr. as column 4.
    ''' </summary>
    Private Sub etatabelle()

        Dim tsEtak As New DataGridTableStyle
        Dim TextBoxColumnnr As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnhoch As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnmittel As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnniedrig As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnBenutzerdef As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim dtc0 As DataColumn = New DataColumn("Nr.", GetType(Int32))
        Dim dtc1 As DataColumn = New DataColumn("1", GetType(Double))
        Dim dtc2 As DataColumn = New DataColumn("2", GetType(Double))
        Dim dtc3 As DataColumn = New DataColumn("3", GetType(Double))
        Dim dtc4 As DataColumn = New DataColumn("4", GetType(Double))
        etakTabelle.Columns.Clear()
        etakTabelle.Columns.Add(dtc1)
        etakTabelle.Columns.Add(dtc2)
        etakTabelle.Columns.Add(dtc3)
        etakTabelle.Columns.Add(dtc4)

        etakTabelle.Columns.Add(dtc0)

        ' The grid shows the DefaultView, so rows added later by Kennlinie_erstellen appear
        ' without rebinding.
        dgEtak.DataSource = etakTabelle.DefaultView

        'Nr.
        TextBoxColumnnr.MappingName = "Nr."
        TextBoxColumnhoch.MappingName = "1"
        TextBoxColumnmittel.MappingName = "2"
        TextBoxColumnniedrig.MappingName = "3"
        TextBoxColumnBenutzerdef.MappingName = "4"
        TextBoxColumnnr.Width = 60
        TextBoxColumnnr.HeaderText = "E [W/m²]"
        TextBoxColumnhoch.Format = "00.00"
        TextBoxColumnmittel.Format = "00.00"
        TextBoxColumnniedrig.Format = "00.00"
        TextBoxColumnBenutzerdef.Format = "00.00"
        TextBoxColumnhoch.Width = 70
        TextBoxColumnmittel.Width = 70
        TextBoxColumnniedrig.Width = 70
        TextBoxColumnBenutzerdef.Width = 85
        TextBoxColumnhoch.HeaderText = "hoch [%]"
        TextBoxColumnmittel.HeaderText = "mittel [%]"
        TextBoxColumnniedrig.HeaderText = "niedrig [%]"
        TextBoxColumnBenutzerdef.HeaderText = "Ben.Def. [%]"

        TextBoxColumnnr.Alignment = HorizontalAlignment.Center
        TextBoxColumnhoch.Alignment = HorizontalAlignment.Center
        TextBoxColumnmittel.Alignment = HorizontalAlignment.Center
        TextBoxColumnniedrig.Alignment = HorizontalAlignment.Center
        TextBoxColumnBenutzerdef.Alignment = HorizontalAlignment.Center

        ' Column styles are matched to data columns by MappingName, so the grid shows Nr. first
        ' even though it is the last data column.
        tsEtak.GridColumnStyles.Add(TextBoxColumnnr)
        tsEtak.GridColumnStyles.Add(TextBoxColumnhoch)
        tsEtak.GridColumnStyles.Add(TextBoxColumnmittel)
        tsEtak.GridColumnStyles.Add(TextBoxColumnniedrig)
        tsEtak.GridColumnStyles.Add(TextBoxColumnBenutzerdef)

        dgEtak.TableStyles.Add(tsEtak)

    End Sub
    ''' <summary>
    ''' Binds dgAuswahl to the shared dtauswahl table and formats seven of its columns. dtauswahl
    ''' must already hold the columns named here, and its first row is the module that every other
    ''' method reads.
    ''' </summary>
    Private Sub auswahltabelle()

        Dim tsModul As New DataGridTableStyle
        Dim TextBoxColumnModul As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnType As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnPmax As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnVpmax As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnIpmax As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnVmax As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnImax As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnEta As DataGridTextBoxColumn = New DataGridTextBoxColumn

        dgAuswahl.DataSource = dtauswahl.DefaultView
        TextBoxColumnModul.MappingName = "Name"
        TextBoxColumnModul.Width = 200
        TextBoxColumnModul.HeaderText = "Bezeichnung"
        TextBoxColumnModul.Alignment = HorizontalAlignment.Center
        tsModul.GridColumnStyles.Add(TextBoxColumnModul)

        TextBoxColumnType.MappingName = "Type"
        TextBoxColumnType.Width = 150
        TextBoxColumnType.HeaderText = "Type"
        TextBoxColumnType.Alignment = HorizontalAlignment.Center
        tsModul.GridColumnStyles.Add(TextBoxColumnType)

        TextBoxColumnPmax.MappingName = "Nominal_Power"
        TextBoxColumnPmax.Width = 90
        TextBoxColumnPmax.HeaderText = "Pmpp [W]"
        TextBoxColumnPmax.Alignment = HorizontalAlignment.Center
        TextBoxColumnPmax.Format = "00.00"
        tsModul.GridColumnStyles.Add(TextBoxColumnPmax)

        TextBoxColumnVpmax.MappingName = "Vmpp"
        TextBoxColumnVpmax.Width = 90
        TextBoxColumnVpmax.HeaderText = "Umpp [V]"
        TextBoxColumnVpmax.Alignment = HorizontalAlignment.Center
        TextBoxColumnVpmax.Format = "00.00"
        tsModul.GridColumnStyles.Add(TextBoxColumnVpmax)

        TextBoxColumnIpmax.MappingName = "Impp"
        TextBoxColumnIpmax.Width = 90
        TextBoxColumnIpmax.HeaderText = "Impp [A]"
        TextBoxColumnIpmax.Alignment = HorizontalAlignment.Center
        TextBoxColumnIpmax.Format = "00.00"
        tsModul.GridColumnStyles.Add(TextBoxColumnIpmax)

        TextBoxColumnVmax.MappingName = "Voc"
        TextBoxColumnVmax.Width = 80
        TextBoxColumnVmax.HeaderText = "Uoc [V]"
        TextBoxColumnVmax.Alignment = HorizontalAlignment.Center
        TextBoxColumnVmax.Format = "00.00"
        tsModul.GridColumnStyles.Add(TextBoxColumnVmax)

        TextBoxColumnImax.MappingName = "Isc"
        TextBoxColumnImax.Width = 80
        TextBoxColumnImax.HeaderText = "Isc [A]"
        TextBoxColumnImax.Alignment = HorizontalAlignment.Center
        TextBoxColumnImax.Format = "00.00"
        tsModul.GridColumnStyles.Add(TextBoxColumnImax)

        TextBoxColumnEta.MappingName = "Efficiency in %"
        TextBoxColumnEta.Width = 80
        TextBoxColumnEta.HeaderText = "eta [%]"
        TextBoxColumnEta.Alignment = HorizontalAlignment.Center
        TextBoxColumnEta.Format = "00.00"
        tsModul.GridColumnStyles.Add(TextBoxColumnEta)

        dgAuswahl.TableStyles.Add(tsModul)


    End Sub
    ''' <summary>
    ''' Binds dgconfig to dtconfig and rebuilds its table style from scratch, so each call shows the
    ''' current configsatz values.
    ''' </summary>
    Private Sub configtoDataView()
        Dim tsconfig As New DataGridTableStyle
        Dim TextBoxColumnconfig As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnconfigtype As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnPmax As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnVpmax As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnIpmax As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnVmax As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnImax As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Dim TextBoxColumnEta As DataGridTextBoxColumn = New DataGridTextBoxColumn

        dgconfig.DataSource = dtconfig.DefaultView
        TextBoxColumnconfig.MappingName = "Name"
        TextBoxColumnconfig.Width = 200
        TextBoxColumnconfig.HeaderText = "Bezeichnung"
        TextBoxColumnconfig.Alignment = HorizontalAlignment.Center
        tsconfig.GridColumnStyles.Add(TextBoxColumnconfig)

        TextBoxColumnconfigtype.MappingName = "Type"
        TextBoxColumnconfigtype.Width = 150
        TextBoxColumnconfigtype.HeaderText = "Type"
        TextBoxColumnconfigtype.Alignment = HorizontalAlignment.Center
        tsconfig.GridColumnStyles.Add(TextBoxColumnconfigtype)

        TextBoxColumnPmax.MappingName = "Nominal_Power"
        TextBoxColumnPmax.Width = 90
        TextBoxColumnPmax.HeaderText = "Pmpp [W]"
        TextBoxColumnPmax.Alignment = HorizontalAlignment.Center
        TextBoxColumnPmax.Format = "00.00"
        tsconfig.GridColumnStyles.Add(TextBoxColumnPmax)

        TextBoxColumnVpmax.MappingName = "Vmpp"
        TextBoxColumnVpmax.Width = 90
        TextBoxColumnVpmax.HeaderText = "Umpp [V]"
        TextBoxColumnVpmax.Alignment = HorizontalAlignment.Center
        TextBoxColumnVpmax.Format = "00.00"
        tsconfig.GridColumnStyles.Add(TextBoxColumnVpmax)

        TextBoxColumnIpmax.MappingName = "Impp"
        TextBoxColumnIpmax.Width = 90
        TextBoxColumnIpmax.HeaderText = "Impp [A]"
        TextBoxColumnIpmax.Alignment = HorizontalAlignment.Center
        TextBoxColumnIpmax.Format = "00.00"
        tsconfig.GridColumnStyles.Add(TextBoxColumnIpmax)

        TextBoxColumnVmax.MappingName = "Voc"
        TextBoxColumnVmax.Width = 90
        TextBoxColumnVmax.HeaderText = "Uoc [V]"
        TextBoxColumnVmax.Alignment = HorizontalAlignment.Center
        TextBoxColumnVmax.Format = "00.00"
        tsconfig.GridColumnStyles.Add(TextBoxColumnVmax)

        TextBoxColumnImax.MappingName = "Isc"
        TextBoxColumnImax.Width = 90
        TextBoxColumnImax.HeaderText = "Isc [A]"
        TextBoxColumnImax.Alignment = HorizontalAlignment.Center
        TextBoxColumnImax.Format = "00.00"
        tsconfig.GridColumnStyles.Add(TextBoxColumnImax)

        TextBoxColumnEta.MappingName = "Efficiency in %"
        TextBoxColumnEta.Width = 80
        TextBoxColumnEta.HeaderText = "eta [%]"
        TextBoxColumnEta.Alignment = HorizontalAlignment.Center
        TextBoxColumnEta.Format = "00.00"
        tsconfig.GridColumnStyles.Add(TextBoxColumnEta)

        ' modulkonfig calls this on every change of the module counts.
        dgconfig.TableStyles.Clear() ' Mono nimmt keinen zweiten TableStyle gleichen MappingNames an
        dgconfig.TableStyles.Add(tsconfig)

    End Sub
    ''' <summary>
    ''' Creates the dtconfig columns and the configsatz row from the first dtauswahl row. When a
    ''' configuration is already stored in the shared variables (dblmodulUmpp above 0), its
    ''' electrical values are reused and the module counts are recovered from them. Otherwise the
    ''' single-module values are copied.
    ''' </summary>
    Private Sub configtabelle()
        ' If dtconfig already has a column of the same name, Add throws and the Try skips the
        ' remaining additions.
        Try

            dtconfig.Columns.Add(New DataColumn("Name", GetType(String)))
            dtconfig.Columns.Add(New DataColumn("Type", GetType(String)))
            dtconfig.Columns.Add(New DataColumn("Nominal_Power", GetType(Double)))
            dtconfig.Columns.Add(New DataColumn("Vmpp", GetType(Double)))
            dtconfig.Columns.Add(New DataColumn("Impp", GetType(Double)))
            dtconfig.Columns.Add(New DataColumn("Voc", GetType(Double)))
            dtconfig.Columns.Add(New DataColumn("Isc", GetType(Double)))
            dtconfig.Columns.Add(New DataColumn("Coefficient_Voltage", GetType(Double)))
            dtconfig.Columns.Add(New DataColumn("Coefficient_Current", GetType(Double)))
            dtconfig.Columns.Add(New DataColumn("Efficiency in %", GetType(Double)))

            dtconfig.Columns.Add(New DataColumn("Length", GetType(Double)))
            dtconfig.Columns.Add(New DataColumn("Width", GetType(Double)))

        Catch ex As Exception

        End Try
        configsatz = dtconfig.NewRow()
        ' dtauswahl must hold at least one row here; its first row is the selected module.
        Dim reihe As DataRow = dtauswahl.Rows(0)
        configsatz.Item("Name") = reihe.Item("Name")
        configsatz.Item("Type") = reihe.Item("Type")
        If dblmodulUmpp > 0 Then


            configsatz.Item("Nominal_Power") = dblmodulPmpp
            configsatz.Item("Vmpp") = dblmodulUmpp
            configsatz.Item("Impp") = dblmodulImpp
            configsatz.Item("Voc") = dblmodulUoc
            configsatz.Item("Isc") = dblmodulisc

            configsatz.Item("Coefficient_Voltage") = reihe.Item("Coefficient_Voltage")
            configsatz.Item("Coefficient_Current") = reihe.Item("Coefficient_Current")

            configsatz.Item("Efficiency in %") = dblmoduleta

            configsatz.Item("Length") = reihe.Item("Length")
            configsatz.Item("Width") = reihe.Item("Width")
            dtconfig.Rows.Add(configsatz)
            Try
                ' Modules per string are recovered as the stored array voltage divided by the
                ' module voltage, rounded half away from zero. Example: 70.2 V stored and 35.1 V
                ' per module give 2. A DBNull cell, a zero module voltage or a result outside the
                ' control's range throws and falls back to 1. The assignment raises
                ' NumericMn_ValueChanged, which at stage 1 calls modulkonfig.
                NumericMn.Value = Math.Round(dblmodulUmpp / reihe.Item("Vmpp"), 0, MidpointRounding.AwayFromZero)
            Catch ex As Exception
                NumericMn.Value = 1
            End Try
            Try
                ' Strings are recovered the same way from current. Example: 16.4 A stored and 8.2
                ' A per module give 2.
                NumericSn.Value = Math.Round(dblmodulImpp / reihe.Item("Impp"), 0, MidpointRounding.AwayFromZero)
            Catch ex As Exception
                NumericSn.Value = 1
            End Try
            ' Example: 2 strings of 2 modules give 4.
            lblModule_txt.Text = (NumericSn.Value * NumericMn.Value).ToString

        Else
            ' No stored configuration, so the row takes the single-module values. In both branches
            ' the efficiency comes from dblmoduleta, not from the dtauswahl row.
            configsatz.Item("Name") = reihe.Item("Name")
            configsatz.Item("Type") = reihe.Item("Type")
            configsatz.Item("Nominal_Power") = reihe.Item("Nominal_Power")
            configsatz.Item("Vmpp") = reihe.Item("Vmpp")
            configsatz.Item("Impp") = reihe.Item("Impp")
            configsatz.Item("Voc") = reihe.Item("Voc")
            configsatz.Item("Isc") = reihe.Item("Isc")

            configsatz.Item("Coefficient_Voltage") = reihe.Item("Coefficient_Voltage")
            configsatz.Item("Coefficient_Current") = reihe.Item("Coefficient_Current")

            configsatz.Item("Efficiency in %") = dblmoduleta

            configsatz.Item("Length") = reihe.Item("Length")
            configsatz.Item("Width") = reihe.Item("Width")

            dtconfig.Rows.Add(configsatz)

        End If
    End Sub
    ''' <summary>
    ''' Configures the chart and binds it to etakTabelle. erstelleEtakennliniec calls this after
    ''' every change of column 3, so the chart is rebound to the table each time.
    ''' </summary>
    Public Sub etacharterstellen()
        Dim ceta = etachart
        With ceta
            Dim ct = .Titles(0)

            .BackColor = Color.Transparent

            ' Chr(10) puts a second, blank line under the axis title text.
            .AxisY.Title.Text = "eta [%]" & Chr(10) & " "
            .AxisX.Title.Text = res.Read_ResX(language, 231) & Chr(10) & " "
            .Gallery = Gallery.Lines
            .AxisX.Gridlines = True
            .MarkerSize = 0
            .MarkerShape = MarkerShape.None
            .AxisX.Title.Font = New Font("Arial", 10, FontStyle.Regular)
            .AxisY.Interlaced = True ' Add background colors in alternating pattern 
            .AxisY.MinorGridlines = False
            .AxisY.TextColor = Color.Blue
            .AxisY.Title.Font = New Font("Arial", 10, FontStyle.Regular)
            .AxisY.Title.TextColor = Color.Blue
            .AxisY2.Visible = False
            .Series(0).LineWidth = 2
            .Series(1).LineWidth = 2
            .Series(2).LineWidth = 2
            .Series(3).LineWidth = 2


            .ToolBar = False
            .DataEditor = False
            .Series(0).YAxis = YAxis.Main
            .Series(0).Color = Color.Blue
            ' The four curve columns share one DataType setting and column 4, Nr., gets another,
            ' so the column order fixed in etatabelle must stay as it is.
            .DataType(0) = CType(2, SysaVo.ChartFX.DataType)
            .DataType(1) = CType(2, SysaVo.ChartFX.DataType)
            .DataType(2) = CType(2, SysaVo.ChartFX.DataType)
            .DataType(3) = CType(2, SysaVo.ChartFX.DataType)
            .DataType(4) = CType(3, SysaVo.ChartFX.DataType)
            .DataSource = etakTabelle
            .BackColor = Color.White
            .Series(0).Legend = "hoch [%] "
            .Series(1).Legend = "mittel [%] "
            .Series(2).Legend = "niedrig [%] "
            .Series(3).Legend = "Ben.Def. [%] "
            .SerLegBoxObj.AutoSize = True
            .SerLegBoxObj.BackColor = Color.White
            .SerLegBox = True
        End With
    End Sub

    ''' <summary>
    ''' Recomputes configsatz for the current counts. Voltages scale with modules per string (Mn),
    ''' currents with strings (Sn), and power with both. Example: a 35.1 V, 8.2 A, 250 W module with
    ''' Mn = 2 and Sn = 2 gives 70.2 V, 16.4 A and 1000 W. The efficiency column keeps the value set
    ''' by configtabelle.
    ''' </summary>
    Public Sub modulkonfig()

        lblModule_txt.Text = (NumericSn.Value * NumericMn.Value).ToString
        Dim reihe As DataRow = dtauswahl.Rows(0)
        configsatz.Item("Vmpp") = reihe.Item("Vmpp") * NumericMn.Value
        configsatz.Item("Impp") = reihe.Item("Impp") * NumericSn.Value
        configsatz.Item("Nominal_Power") = reihe.Item("Nominal_Power") * NumericSn.Value * NumericMn.Value
        configsatz.Item("Voc") = reihe.Item("Voc") * NumericMn.Value
        configsatz.Item("Isc") = reihe.Item("Isc") * NumericSn.Value


        configtoDataView()
    End Sub
    ''' <summary>
    ''' Also runs at stage 1, so counts set during Load and during tab switches still update
    ''' configsatz. Button1 is enabled so the changed counts can be confirmed.
    ''' </summary>
    Private Sub NumericSn_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericSn.ValueChanged
        If Formloaded = 1 Or Formloaded = 2 Then
            modulkonfig()
            Button1.Enabled = True
        End If
    End Sub
    Private Sub NumericMn_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericMn.ValueChanged
        If Formloaded = 1 Or Formloaded = 2 Then
            modulkonfig()
            Button1.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Fills etakTabelle with 200 rows for irradiance 5 to 1000 W/m² in steps of 5. Each fixed
    ''' curve uses eta(G) = G · ln(A · G) / (B · G² + C · G + D) with its own A, B, C and D. Each
    ''' row stores module efficiency · eta(G) / curve maximum, so each curve peaks at the module
    ''' efficiency. Column 3 starts at 0 and is filled later by erstelleEtakennliniec.
    ''' </summary>
    Public Sub Kennlinie_erstellen()
        Dim zeilekennlinie As DataRow = etakTabelle.NewRow
        Dim reihe As DataRow = dtauswahl.Rows(0)
        Dim etaspmax, etaminmax, etamaxmax As Double
        Dim eta, etamitm, etanietm As Double
        Dim A, B, C, D As Double
        ' The maxima start at 0. Every A · G here exceeds 1 and every denominator is positive, so
        ' each curve is positive and the search finds a positive peak.
        etaspmax = 0
        etaminmax = 0
        etamaxmax = 0
        ' Search pass: finds the maximum of each curve over integer G from 1 to 1000. The three
        ' curves share A to D, so the coefficients are reassigned before each formula.
        For G As Integer = 1 To 1000 Step 1
            A = 97604
            B = 0.00978
            C = 160.2
            D = 234
            eta = G * Math.Log(A * G) / (B * G ^ 2 + G * C + D)
            If etaspmax < eta Then etaspmax = eta

            A = 34842
            B = 0.0071
            C = 126.9
            D = 3803.8
            etamitm = G * Math.Log(A * G) / (B * G ^ 2 + G * C + D)
            If etaminmax < etamitm Then etaminmax = etamitm

            A = 3629
            B = 0.01573
            C = 75.4
            D = 9611.9
            etanietm = G * Math.Log(A * G) / (B * G ^ 2 + G * C + D)
            If etamaxmax < etanietm Then etamaxmax = etanietm
        Next
        ' Row index r holds irradiance i = 5 · (r + 1), the mapping that the slider code in
        ' erstelleEtakennliniec relies on.
        For i As Integer = 5 To 1000 Step 5

            zeilekennlinie = etakTabelle.NewRow
            zeilekennlinie.Item("Nr.") = i
            A = 97604
            B = 0.00978
            C = 160.2
            D = 234
            eta = i * Math.Log(A * i) / (B * i ^ 2 + i * C + D)
            ' Example: if eta at this irradiance is 0.9 of the curve's peak and the module
            ' efficiency is 15, the cell gets 13.5.
            zeilekennlinie.Item(0) = reihe.Item("Efficiency in %") * (eta / etaspmax)
            A = 34842
            B = 0.0071
            C = 126.9
            D = 3803.8
            etamitm = i * Math.Log(A * i) / (B * i ^ 2 + i * C + D)

            zeilekennlinie.Item(1) = reihe.Item("Efficiency in %") * (etamitm / etaminmax)

            A = 3629
            B = 0.01573
            C = 75.4
            D = 9611.9
            etanietm = i * Math.Log(A * i) / (B * i ^ 2 + i * C + D)
            zeilekennlinie.Item(2) = reihe.Item("Efficiency in %") * (etanietm / etamaxmax)

            zeilekennlinie.Item(3) = 0
            etakTabelle.Rows.Add(zeilekennlinie)
        Next i
    End Sub

    ''' <summary>
    ''' The chosen preset is drawn with line width 2 and the others with width 1. btnCloseEta is
    ''' enabled only at stage 2, so presets set during Load or by a tab switch do not enable it.
    ''' </summary>
    Private Sub RB_high_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_high.CheckedChanged
        If RB_high.Checked Then
            etachart.Series(0).LineWidth = 2
        Else
            etachart.Series(0).LineWidth = 1
        End If
        If Formloaded = 2 Then
            btnCloseEta.Enabled = True
        End If
    End Sub
    Private Sub RB_middel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_middel.CheckedChanged
        If RB_middel.Checked Then
            etachart.Series(1).LineWidth = 2
        Else
            etachart.Series(1).LineWidth = 1
        End If
        If Formloaded = 2 Then
            btnCloseEta.Enabled = True
        End If
    End Sub
    Private Sub RB_low_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_low.CheckedChanged
        If RB_low.Checked Then
            etachart.Series(2).LineWidth = 2
        Else
            etachart.Series(2).LineWidth = 1
        End If
        If Formloaded = 2 Then
            btnCloseEta.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Highlights the curves that belong to the shown tab: the checked preset on the preset tab,
    ''' and column 3 on the user tab. Formloaded is held at 1 meanwhile so the preset handlers do
    ''' not enable btnCloseEta for the programmatic check below. It is set to 2 afterwards in every
    ''' case, including during Load.
    ''' </summary>
    Private Sub TabControl2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl2.SelectedIndexChanged
        '1 = schon gewählte selectionchange ereignis
        Formloaded = 1
        If TabControl2.SelectedIndex = 0 Then
            If RB_high.Checked Then
                etachart.Series(0).LineWidth = 2
            Else
                etachart.Series(0).LineWidth = 1
            End If
            If RB_middel.Checked Then
                etachart.Series(1).LineWidth = 2
            Else
                etachart.Series(1).LineWidth = 1
            End If
            If RB_low.Checked Then
                etachart.Series(2).LineWidth = 2
            Else
                etachart.Series(2).LineWidth = 1
            End If
            etachart.Series(3).LineWidth = 1
            ' When no preset is checked, the middle curve is chosen, so returning to the preset
            ' tab leaves one preset selected.
            If RB_high.Checked = False And RB_middel.Checked = False And RB_low.Checked = False Then
                RB_middel.Checked = True
                etachart.Series(1).LineWidth = 2
            End If
        Else
            etachart.Series(0).LineWidth = 1
            etachart.Series(1).LineWidth = 1
            etachart.Series(2).LineWidth = 1
            etachart.Series(3).LineWidth = 2
        End If
        '2 = 2. ereignis steuerung
        Formloaded = 2

    End Sub
    ''' <summary>
    ''' Writes the user curve settings as one line in the same 'B;Q;Max;Min;Mn;Sn' form that Load
    ''' reads from strdyneta, so a saved file and a stored setting use one format. Cancelling the
    ''' dialog changes nothing, and any exception shows a failure message instead.
    ''' </summary>
    Private Sub btnKennlinie_Speichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKennlinie_Speichern.Click
        Try
            Dim strDateiName As String
            Dim fs As FileStream
            Dim strKennlinieSpeichern As String = "B" & ";" & TrackBarQ.Value.ToString & ";" & TrackBarMax.Value.ToString & ";" & TrackBarMin.Value.ToString & ";" & NumericMn.Value.ToString & ";" & NumericSn.Value.ToString


            With SaveKennlinieDlg
                .InitialDirectory = .RestoreDirectory
                .RestoreDirectory = True
                .Filter = "Kennlinien-Dateien (*.mkl)|*.mkl|Alle Dateien(*.*)|*.*)"
                .CheckFileExists = False
                .CheckPathExists = True
                .DefaultExt = "mkl"
                .AddExtension = True

                If .ShowDialog() = DialogResult.Cancel Then
                    Exit Sub
                End If
                strDateiName = .FileName
            End With
            fs = New FileStream(strDateiName, FileMode.Create, FileAccess.Write)
            Dim sw As New StreamWriter(fs)
            sw.Write(strKennlinieSpeichern)
            sw.Close()
            lbl_save.Visible = True
            ' Strips everything up to the last backslash so that only the file name is shown.
            ' Example: 'C:\curves\roof.mkl' becomes 'roof.mkl'.
            While strDateiName.IndexOf("\") > -1
                Dim index As Integer = strDateiName.IndexOf("\")
                Dim laenge As Integer = (strDateiName.Length - strDateiName.IndexOf("\"))
                strDateiName = strDateiName.Substring((strDateiName.IndexOf("\") + 1), (strDateiName.Length - strDateiName.IndexOf("\")) - 1)
            End While
            lbl_save.Text = strDateiName & " erfolgreich gespreichert"
        Catch ex As Exception
            lbl_save.Visible = True
            lbl_save.Text = "speichern fehlgeschlagen"
        End Try
    End Sub
    ''' <summary>
    ''' Reads the first line of a curve file and applies its fields to the sliders and count
    ''' controls. Field 0 is not checked, so a line whose first field is not B still loads.
    ''' </summary>
    Private Sub btnKennlinie_laden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKennlinie_laden.Click
        Dim strDateiName As String
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim strKennlinieLesen As String
        Dim strKennlinieArray() As String


        With openKennliniedlg
            .InitialDirectory = .RestoreDirectory
            .RestoreDirectory = True
            .Filter = "Kennlinien-Dateien (*.mkl)|*.mkl|Alle Dateien(*.*)|*.*)"
            .CheckFileExists = False
            .CheckPathExists = True
            .DefaultExt = "mkl"
            .AddExtension = True
            If .ShowDialog() = DialogResult.Cancel Then
                Exit Sub
            Else
                strDateiName = .FileName
            End If

        End With
        Try
            ' Opening can still fail after the dialog, for example when the file does not exist,
            ' because CheckFileExists is off.
            fs = New FileStream(strDateiName, FileMode.Open, FileAccess.Read)
        Catch ex As Exception
            lbl_save.Visible = True
            lbl_save.Text = "laden fehlgeschlagen"
            Exit Sub
        End Try
        sr = New StreamReader(fs)
        ' Only the first line of the file is read; Split gives an empty file one empty field.
        strKennlinieLesen = sr.ReadLine
        strKennlinieArray = Split(strKennlinieLesen, ";")
        Try
            ' Each field has its own Try, so one bad value does not stop the others. The string is
            ' converted implicitly, and a value outside the slider range throws as well. At stage
            ' 2, each successful assignment raises the slider handler, which recomputes the curve.
            TrackBarQ.Value = strKennlinieArray(1)
        Catch ex As Exception
            lbl_save.Visible = True
            lbl_save.Text = "laden fehlgeschlagen"
        End Try
        Try
            ' Max is set before Min; the slider handlers keep Min at or below Max by moving the
            ' other slider.
            TrackBarMax.Value = strKennlinieArray(2)
        Catch ex As Exception
            lbl_save.Visible = True
            lbl_save.Text = "laden fehlgeschlagen"
        End Try
        Try
            TrackBarMin.Value = strKennlinieArray(3)
        Catch ex As Exception
            lbl_save.Visible = True
            lbl_save.Text = "laden fehlgeschlagen"
        End Try
        Try
            ' An unusable count falls back to 1, which also raises the count handler and updates
            ' configsatz.
            NumericMn.Value = strKennlinieArray(4)
        Catch ex As Exception
            NumericMn.Value = 1
        End Try
        Try
            NumericSn.Value = strKennlinieArray(5)
        Catch ex As Exception
            NumericSn.Value = 1
        End Try

        sr.Close()
        While strDateiName.IndexOf("\") > -1
            Dim index As Integer = strDateiName.IndexOf("\")
            Dim laenge As Integer = (strDateiName.Length - strDateiName.IndexOf("\"))
            strDateiName = strDateiName.Substring((strDateiName.IndexOf("\") + 1), (strDateiName.Length - strDateiName.IndexOf("\")) - 1)
        End While
        ' The curve is recomputed once more after all fields are set, since a field that failed,
        ' or that matched the current value, raised no handler.
        erstelleEtakennliniec()
        lbl_save.Visible = True
        lbl_save.Text = strDateiName & " erfolgreich geladen"
    End Sub
    ''' <summary>
    ''' Each slider unit covers two table rows of 5 W/m², so the labels show value · 10 W/m².
    ''' Lowering Max below Min drags Min along, and that assignment raises the Min handler, which
    ''' recomputes as well.
    ''' </summary>
    Private Sub TrackBarMax_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarMax.ValueChanged
        If Formloaded = 2 Then
            If TrackBarMax.Value < TrackBarMin.Value Then
                TrackBarMin.Value = TrackBarMax.Value
                lbl_Low_Offsetvalue.Text = (TrackBarMin.Value * 10).ToString & " W/m²"
            End If
            lbl_High_Offsetvalue.Text = (TrackBarMax.Value * 10).ToString & " W/m²"
            erstelleEtakennliniec()
            lbl_save.Visible = False
            btnCloseEta.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Mirror of the Max handler: raising Min above Max pushes Max up, and that nested handler also
    ''' recomputes the curve.
    ''' </summary>
    Private Sub TrackBarMin_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarMin.ValueChanged
        If Formloaded = 2 Then
            If TrackBarMin.Value > TrackBarMax.Value Then
                TrackBarMax.Value = TrackBarMin.Value
                lbl_High_Offsetvalue.Text = (TrackBarMax.Value * 10).ToString & " W/m²"
            End If
            lbl_Low_Offsetvalue.Text = (TrackBarMin.Value * 10).ToString & " W/m²"
            erstelleEtakennliniec()
            lbl_save.Visible = False
            btnCloseEta.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Q changes only the shape of the rising segment; the two thresholds stay where they are.
    ''' </summary>
    Private Sub TrackBarQ_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarQ.ValueChanged
        If Formloaded = 2 Then
            erstelleEtakennliniec()
            lbl_save.Visible = False
            btnCloseEta.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds column 3 of etakTabelle from the three sliders in three parts: zero below the Min
    ''' threshold, a rising segment between Min and Max, and the module efficiency from Max up. The
    ''' segment shape uses the same formula as the fixed curves, with coefficients that depend on Q.
    ''' </summary>
    Public Sub erstelleEtakennliniec()
        Dim reihe As DataRow = dtauswahl.Rows(0)
        Dim zeilekennlinie As DataRow = etakTabelle.NewRow
        Dim Emax, E As Double
        Dim etaanfang As Double = 0
        Dim durchlauf As Integer
        Dim schrittweiteneta As Double
        Dim etaAktuell As Double = 0
        Dim A, B, C, D As Double
        ' A, B and C grow with Q + 1, and D falls linearly with Q. At Q = 100, A, B and C equal
        ' 97604, 0.00978 and 160.2, the first fixed curve's values, and D reaches 0. At Q = 0, D
        ' equals the third fixed curve's 9611.9.
        A = 966.3762376237623 * (TrackBarQ.Value + 1)
        B = 9.683168316831683E-05 * (TrackBarQ.Value + 1)
        C = 1.586138613861386 * (TrackBarQ.Value + 1)
        D = 9611.9 - 96.119 * TrackBarQ.Value

        ' The peak of the shaped curve over E = 1 to 1000 is the divisor that scales the rising
        ' segment relative to the module efficiency.
        For E = 1 To 1000 Step 1
            etaAktuell = E * Math.Log(A * E) / (B * E ^ 2 + E * C + D)
            If etaanfang < etaAktuell Then etaanfang = etaAktuell
        Next
        'Threshold
        durchlauf = 0
        ' Rows 0 to 2 · Min − 1 cover irradiance up to Min · 10 W/m². Example: Min = 10 zeroes
        ' rows 0 to 19, that is 5 to 100 W/m². After the loop, durchlauf equals 2 · Min, where the
        ' next part starts; with Min = 0 it stays 0.
        If TrackBarMin.Value > 0 Then
            For durchlauf = 0 To TrackBarMin.Value * 2 - 1
                etakTabelle.Rows(durchlauf).Item(3) = 0
            Next
        End If
        'lineare Steigung before Threshold
        A = 966.3762376237623 * (TrackBarQ.Value + 1)
        B = 9.683168316831683E-05 * (TrackBarQ.Value + 1)
        C = 1.586138613861386 * (TrackBarQ.Value + 1)
        D = 9611.9 - 96.119 * TrackBarQ.Value
        ' Emax is both the first irradiance and the step fed into the shape. The denominator
        ' simplifies to 10 · (Max − Min), so the step is 500 / (Max − Min), and after the 2 · (Max
        ' − Min) rows of this part the last E is exactly 1000. Example: Min = 10 and Max = 60 give
        ' a step of 10, rows 20 to 119, and E running 10, 20, … 1000. With Max equal to Min, the
        ' loop below covers no rows.
        Emax = 1000 / (1000 - ((TrackBarMin.Value + 100 - TrackBarMax.Value) * 10)) * 5
        schrittweiteneta = Emax
        For durchlauf = durchlauf To TrackBarMax.Value * 2 - 1
            etaAktuell = Emax * Math.Log(A * Emax) / (B * Emax ^ 2 + Emax * C + D)
            etakTabelle.Rows(durchlauf).Item(3) = reihe.Item("Efficiency in %") * (etaAktuell / etaanfang)
            Emax += schrittweiteneta
        Next
        'Maximum
        For durchlauf = TrackBarMax.Value * 2 To 200
            Try
                etakTabelle.Rows(durchlauf).Item(3) = reihe.Item("Efficiency in %")
            Catch ex As Exception
            End Try
            If durchlauf > 199 Then Exit For
        Next

        ' The chart is rebound after each recomputation so that it shows the new column 3.
        etacharterstellen()
    End Sub
    ''' <summary>
    ''' Handler actually wired to btnCloseEta, with the same steps as btnCloseEta_Click: it encodes
    ''' the selection, fills dbldyneta relative to the module efficiency, and copies configsatz into
    ''' the shared variables before closing.
    ''' </summary>
    Private Sub btnCloseEta_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseEta.Click
        Dim zeile As Integer
        If TabControl2.SelectedIndex = 1 Then 'Benutzerdefinierte Kennlinie
            zeile = 3
            strdyneta = "B;" & TrackBarQ.Value.ToString & ";" & TrackBarMax.Value.ToString & ";" & TrackBarMin.Value.ToString & ";" & NumericMn.Value & ";" & NumericSn.Value
        Else
            If RB_high.Checked Then
                zeile = 0
                strdyneta = zeile.ToString & ";" & NumericMn.Value & ";" & NumericSn.Value
            ElseIf RB_middel.Checked Then
                zeile = 1
                strdyneta = zeile.ToString & ";" & NumericMn.Value & ";" & NumericSn.Value
            ElseIf RB_low.Checked Then
                zeile = 2
                strdyneta = zeile.ToString & ";" & NumericMn.Value & ";" & NumericSn.Value
            End If
        End If
        ' Value · 100 / module efficiency per row, read from the column chosen above.
        For i As Integer = 0 To (dbldyneta.Length - 1)
            dbldyneta(i) = CDbl(etakTabelle.Rows(i).Item(zeile) * (100 / dblmoduleta))
        Next
        dblmodulUmpp = configsatz.Item("Vmpp")   'Vpmax
        dblmodulImpp = configsatz.Item("Impp")    'Ipmax
        dblmodulUoc = configsatz.Item("Voc")
        dblmodulisc = configsatz.Item("Isc")
        dblmodulPmpp = configsatz.Item("Nominal_Power")
        dblmoduleta = configsatz.Item("Efficiency in %")
        intmodulanzahl = CInt(lblModule_txt.Text)
        intAnzModulString = Convert.ToInt32(NumericMn.Value)
        intAnzString = Convert.ToInt32(NumericSn.Value)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Confirms like btnCloseEta_Click_1 and additionally records in boolerweitereModule whether
    ''' the array has more than one module per string or more than one string.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim zeile As Integer
        If TabControl2.SelectedIndex = 1 Then 'Benutzerdefinierte Kennlinie
            zeile = 3
            strdyneta = "B;" & TrackBarQ.Value.ToString & ";" & TrackBarMax.Value.ToString & ";" & TrackBarMin.Value.ToString & ";" & NumericMn.Value & ";" & NumericSn.Value
        Else
            If RB_high.Checked Then
                zeile = 0
                strdyneta = zeile.ToString & ";" & NumericMn.Value & ";" & NumericSn.Value
            ElseIf RB_middel.Checked Then
                zeile = 1
                strdyneta = zeile.ToString & ";" & NumericMn.Value & ";" & NumericSn.Value
            ElseIf RB_low.Checked Then
                zeile = 2
                strdyneta = zeile.ToString & ";" & NumericMn.Value & ";" & NumericSn.Value
            End If
        End If
        For i As Integer = 0 To (dbldyneta.Length - 1)
            dbldyneta(i) = CDbl(etakTabelle.Rows(i).Item(zeile) * (100 / dblmoduleta))
        Next
        dblmodulUmpp = configsatz.Item("Vmpp")   'Vpmax
        dblmodulImpp = configsatz.Item("Impp")    'Ipmax
        dblmodulUoc = configsatz.Item("Voc")
        dblmodulisc = configsatz.Item("Isc")
        dblmodulPmpp = configsatz.Item("Nominal_Power")
        dblmoduleta = configsatz.Item("Efficiency in %")
        intmodulanzahl = CInt(lblModule_txt.Text)
        intAnzModulString = Convert.ToInt32(NumericMn.Value)
        intAnzString = Convert.ToInt32(NumericSn.Value)
        ' Example: Mn = 1 and Sn = 3 set the flag; Mn = 1 and Sn = 1 clear it.
        If intAnzModulString > 1 Or intAnzString > 1 Then
            boolerweitereModule = True
        Else
            boolerweitereModule = False
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without writing any shared variable.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub etachart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles etachart.Load

    End Sub
End Class
