' Handles part of the main form's events: entering new solar module and inverter records into
' their databases, choosing the mounting type, starting a new measurement-file load, opening
' comparison files and opening helper windows. Each database insert first reads its text inputs.
' If one fails, it marks that field red, shows a message and stops. It then reads the numeric
' fields with a fallback of 0 and passes everything to a single InsertInDB call. The mounting
' handlers and the load menu share the form's calculation state (berechnetOK and the status line),
' so a mounting change marks earlier results as stale. Language settings reach the helper forms
' through strCBOLANG and language, which are set before each Show.
#Region " Imports "
Imports System
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
#End Region
Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so one value serves every instance; the link handlers copy it into frmeta and frmwr
    ''' together with language before showing them.
    ''' </summary>
    Public Shared strCBOLANG As String

#Region " Deklarationen "
#End Region

    ''' <summary>
    ''' Opens the dbinverter window as wide as the stored screen resolution and 100 pixels less than
    ''' its height, then repaints this form.
    ''' </summary>
    Private Sub btnnextmodul_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnnextmodul.Click
        dbinverter.Show()
        dbinverter.BringToFront()
        dbinverter.Focus()
        dbinverter.Size = New Size(intaufloesungBreit, intAufloesungHoch - 100)
        Refresh()
    End Sub

    ''' <summary>
    ''' Same result as btnnextmodul_Click, but brings the window forward before Show, sets focus
    ''' last and does not repaint this form.
    ''' </summary>
    Private Sub btnprecalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnprecalc.Click
        dbinverter.BringToFront()
        dbinverter.Show()
        dbinverter.Size = New Size(intaufloesungBreit, intAufloesungHoch - 100)
        dbinverter.Focus()

    End Sub

    ''' <summary>
    ''' Hands the language settings to the shared frmeta before Show so it opens in the same
    ''' language; unlike LinkLabel1_LinkClicked it keeps frmeta's current size.
    ''' </summary>
    Private Sub lnklblmodulkennlinie_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        frmeta.strCBOLANG = strCBOLANG
        frmeta.language = language
        frmeta.Show()
    End Sub
    ''' <summary>
    ''' Prints bild at its own resolution at the top-left corner of the margin area, without scaling
    ''' it to fit; HasMorePages False ends the job after this single page.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        Dim graph As System.Drawing.Graphics = e.Graphics
        graph.DrawImageUnscaled(bild, e.MarginBounds.X, e.MarginBounds.Y)
        e.HasMorePages = False
    End Sub

    Private Sub cbaufjahr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim intday As Double
        Dim inthour As Double
        Dim intday1 As Integer
        Dim inthour1 As Integer

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: manufacturer, name, then cell type. The first failure turns
    ''' that control red, shows message 325 and returns before InsertInDB, so no module row is
    ''' written. InsertintoManu has already run by the time the cell type is checked, so a failing
    ''' cell type still leaves that manufacturer call done.
    ''' </summary>
    Private Sub btnInsertModul_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsertModul.Click

        Dim moduleDatenbank As New datenbank
        Dim dblcoe1, dblcoe0, dblmodulimpp, dbl_mppl, dblimaxmodul, dblvoc, dblmodulpowerWp As Double
        Dim modulehersteller As Integer
        Dim strherstellname, strmodulname, strcelltype As String
        Dim verfahrenfunkt As Boolean
        Dim cellTypeint As Integer

        Try
            strherstellname = txtModulManufacturer.Text
            ' The integer returned here is the manufacturer value that InsertInDB receives as its
            ' second argument; if the call throws, nothing else is read.
            modulehersteller = moduleDatenbank.InsertintoManu(strherstellname)
            txtModulManufacturer.BackColor = Color.White
        Catch ex As Exception
            txtModulManufacturer.BackColor = Color.Red
            MessageBox.Show(res.Read_ResX(language, 325))
            Exit Sub
        End Try
        Try
            strmodulname = txtModulName.Text
            txtModulName.BackColor = Color.White
        Catch ex As Exception
            txtModulName.BackColor = Color.Red
            MessageBox.Show(res.Read_ResX(language, 325))
            Exit Sub
        End Try

        Try
            strcelltype = cbModulCellType.SelectedItem
            ' With nothing selected, SelectedItem is Nothing, so celltype throws on strtype.Equals
            ' and the Catch below handles it; text that matches no entry gives 0 and passes
            ' without a stop.
            cellTypeint = celltype(strcelltype)
            cbModulCellType.BackColor = Color.White
        Catch ex As Exception
            cbModulCellType.BackColor = Color.Red
            MessageBox.Show(res.Read_ResX(language, 325))
            Exit Sub
        End Try

        ' Numeric fields never stop the insert: if a conversion fails, that value is stored as 0.
        Try
            ' The value from the nominal-power field goes in as the fourth InsertInDB argument,
            ' and the value from the Vmpp field as the fifth.
            dblimaxmodul = Convert.ToDouble(numinsertModulnompower.Value)
        Catch ex As Exception
            dblimaxmodul = 0
        End Try

        Try
            dblmodulpowerWp = Convert.ToDouble(numinsertModulvmpp.Value)
        Catch ex As Exception
            dblmodulpowerWp = 0
        End Try


        ' dblmodulimpp goes to InsertInDB at the place of Isc (dbl_mppl is the Impp), so it reads
        ' the Isc field; reading numinsertModulimpp twice stored every new module's Impp as its Isc.
        Try
            dblmodulimpp = Convert.ToDouble(numinsertModulisc.Value)
        Catch ex As Exception
            dblmodulimpp = 0
        End Try
        Try
            dbl_mppl = Convert.ToDouble(numinsertModulimpp.Value)
        Catch ex As Exception
            dbl_mppl = 0
        End Try
        Try
            dblvoc = Convert.ToDouble(numinsertModulvoc.Value)
        Catch ex As Exception
            dblvoc = 0
        End Try

        Try
            dblcoe1 = Convert.ToDouble(numinsertModulcoevolt.Value)
        Catch ex As Exception
            dblcoe1 = 0
        End Try
        Try
            dblcoe0 = Convert.ToDouble(numinsertModulcoecurr.Value)
        Catch ex As Exception
            dblcoe0 = 0
        End Try

        Dim dblabeflange As Double
        Try
            dblabeflange = Convert.ToDouble(numinsertModulleng.Value)
        Catch ex As Exception
            dblabeflange = 0
        End Try
        Dim dblabelflbreite As Double
        Try
            dblabelflbreite = Convert.ToDouble(numinsertModulwidth.Value)
        Catch ex As Exception
            dblabelflbreite = 0
        End Try
        Dim dblmodulefficiency As Double
        Try
            dblmodulefficiency = Convert.ToDouble(numinsertModuleff.Value)
        Catch ex As Exception
            dblmodulefficiency = 0
        End Try

        ' InsertInDB takes its arguments in this order: name, manufacturer, cell-type number,
        ' nominal power, Vmpp, Impp, Isc, Voc, voltage coefficient, current coefficient, length,
        ' width, efficiency. On True, herstellersuchen runs after the success message 439; on
        ' False, message 476 appears.
        verfahrenfunkt = moduleDatenbank.InsertInDB(strmodulname, modulehersteller, cellTypeint, dblimaxmodul, dblmodulpowerWp, dbl_mppl, dblmodulimpp, dblvoc, dblcoe1, dblcoe0, dblabeflange, dblabelflbreite, dblmodulefficiency)
        If verfahrenfunkt = True Then
            MessageBox.Show(res.Read_ResX(language, 439))
            moduleDatenbank.herstellersuchen()
        Else
            MessageBox.Show(res.Read_ResX(language, 476))
        End If
    End Sub

    ''' <summary>
    ''' Maps the cell-type text to its stored number by exact, case-sensitive comparisons. Every If
    ''' is tested even after a match, but since the texts all differ, at most one sets the result.
    ''' Text that matches none returns 0, the default of the function's return value; for example,
    ''' "poly" gives 2 and "Poly" gives 0.
    ''' </summary>
    Function celltype(ByVal strtype As String) As Integer
        If strtype.Equals("mono") Then
            celltype = 1
        End If
        If strtype.Equals("poly") Then
            celltype = 2
        End If
        If strtype.Equals("a-Si (single)") Then
            celltype = 3
        End If
        If strtype.Equals("a-Si (tandem)") Then
            celltype = 4
        End If
        If strtype.Equals("a-Si (triple)") Then
            celltype = 5
        End If
        If strtype.Equals("CdTe") Then
            celltype = 6
        End If
        If strtype.Equals("EFG") Then
            celltype = 7
        End If
        If strtype.Equals("ribbon") Then
            celltype = 8
        End If
        If strtype.Equals("CIS") Then
            celltype = 9
        End If
        If strtype.Equals("Apex") Then
            celltype = 10
        End If
        If strtype.Equals("HIT") Then
            celltype = 11
        End If
        ' The comparison includes the µ character, so the list entry must use exactly the same
        ' character to match.
        If strtype.Equals("µc-Si") Then
            celltype = 12
        End If
        If strtype.Equals("mono-LGBC") Then
            celltype = 13
        End If
        If strtype.Equals("µc-Si / a-Si") Then
            celltype = 14
        End If

        ' 15 and 16 as in the search list (ComboBox1_SelectedValueChanged): a second "mono-LGBC"
        ' here stored mono-LGBC as 15 (Spheral), Spheral as 16 (DSC) and DSC as 0.
        If strtype.Equals("Spheral Solar c-Si") Then
            celltype = 15
        End If
        If strtype.Equals("DSC") Then
            celltype = 16
        End If
        If strtype.Equals("CSG") Then
            celltype = 17
        End If
        If strtype.Equals("CIGS") Then
            celltype = 18
        End If
        ' "a-Si" on its own is a separate exact match from the three bracketed a-Si entries, so
        ' "a-Si (single)" gives 3, not 19.
        If strtype.Equals("a-Si") Then
            celltype = 19
        End If


    End Function
    ''' <summary>
    ''' Sets frmeta to a fixed 1020 by 610 pixels before showing it, with the same steps as
    ''' LinkLabel3_LinkClicked.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        frmeta.strCBOLANG = strCBOLANG
        frmeta.language = language
        frmeta.Size = New Size(1020, 610)
        frmeta.Show()
    End Sub

    ''' <summary>
    ''' Passes the language settings to frmwr before Show, just as the frmeta links do.
    ''' </summary>
    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        frmwr.strCBOLANG = strCBOLANG
        frmwr.language = language
        frmwr.Show()
    End Sub

    ''' <summary>
    ''' Follows the module insert's pattern with two stopping checks, manufacturer and then name;
    ''' each marks its field red, shows message 325 and returns before InsertInDB.
    ''' </summary>
    Private Sub btnInsertInverter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsertInverter.Click

        Dim wrdatenbank As New inverterdb
        Dim strinvertername, strinverterhersteller As String
        Dim verfahrenfunkt As Boolean
        Dim dblEffaptM1bei100, dblEffaptM1bei50, dblEffaptM1bei20, dblEffaptM1bei10, dblEffaptM1bei5, dblinvMPPrangeMIN, dblinvMPPRangeINMAX, dblinvNomWreffinChart, dblinvNomVofRangeoutChart As Double

        Dim intNomWFromDfInt As Integer

        Try
            strinverterhersteller = txtinvhersteller.Text
            ' The integer from InsertintoManu is passed as InsertInDB's second argument, the same
            ' place the module insert uses for its manufacturer value.
            intNomWFromDfInt = wrdatenbank.InsertintoManu(strinverterhersteller)
        Catch ex As Exception
            txtinvhersteller.BackColor = Color.Red
            MessageBox.Show(res.Read_ResX(language, 325))
            Exit Sub
        End Try
        Try
            strinvertername = txtinvname.Text
        Catch ex As Exception
            txtinvname.BackColor = Color.Red
            MessageBox.Show(res.Read_ResX(language, 325))
            Exit Sub
        End Try
        Try
            dblinvNomWreffinChart = Convert.ToDouble(numinvnomPower.Value)
        Catch ex As Exception
            dblinvNomWreffinChart = 0
        End Try
        Try
            dblinvMPPrangeMIN = Convert.ToDouble(numInvMppfrom.Value)
        Catch ex As Exception
            dblinvMPPrangeMIN = 0
        End Try
        Try
            dblinvMPPRangeINMAX = Convert.ToDouble(numInvMppto.Value)
        Catch ex As Exception
            dblinvMPPRangeINMAX = 0
        End Try
        Try
            dblinvNomVofRangeoutChart = Convert.ToDouble(numInvInputV.Value)
        Catch ex As Exception
            dblinvNomVofRangeoutChart = 0
        End Try
        ' The efficiency values are read from the lowest to the highest load and passed in that
        ' order: 5, 10, 20, 30, 50 and 100.
        Try
            dblEffaptM1bei5 = Convert.ToDouble(txtInvEff5.Value)
        Catch ex As Exception
            dblEffaptM1bei5 = 0
        End Try
        Try
            dblEffaptM1bei10 = Convert.ToDouble(txtInvEff10.Value)
        Catch ex As Exception
            dblEffaptM1bei10 = 0
        End Try
        Try
            dblEffaptM1bei20 = Convert.ToDouble(txtInvEff20.Value)
        Catch ex As Exception
            dblEffaptM1bei20 = 0
        End Try
        Try
            ' dblInvEff30 is not declared in this method, unlike the other efficiency values, so
            ' its value remains after the click.
            dblInvEff30 = Convert.ToDouble(txtInvEff30.Value)
        Catch ex As Exception
            dblInvEff30 = 0
        End Try
        Try
            dblEffaptM1bei50 = Convert.ToDouble(txtInvEff50.Value)
        Catch ex As Exception
            dblEffaptM1bei50 = 0
        End Try
        Try
            dblEffaptM1bei100 = Convert.ToDouble(txtInvEff100.Value)
        Catch ex As Exception
            dblEffaptM1bei100 = 0
        End Try

        ' On success the manufacturer search runs before the success message 440, the reverse of
        ' the module path; on failure, message 476 appears.
        verfahrenfunkt = wrdatenbank.InsertInDB(strinvertername, intNomWFromDfInt, dblinvNomWreffinChart, dblinvMPPrangeMIN, dblinvMPPRangeINMAX, dblinvNomVofRangeoutChart, dblEffaptM1bei5, dblEffaptM1bei10, dblEffaptM1bei20, dblInvEff30, dblEffaptM1bei50, dblEffaptM1bei100)
        If verfahrenfunkt = True Then
            wrdatenbank.invherstellersuchen()
            MessageBox.Show(res.Read_ResX(language, 440))

        Else
            MessageBox.Show(res.Read_ResX(language, 476))
        End If
    End Sub

    ''' <summary>
    ''' Copies the check box state into frmwr.wrUsing on every click, so frmwr sees the current
    ''' choice.
    ''' </summary>
    Private Sub cbBenDefWRnutzen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbBenDefWRnutzen.Click
        If cbBenDefWRnutzen.Checked = True Then
            frmwr.wrUsing = True
        Else
            frmwr.wrUsing = False
        End If
    End Sub
    ''' <summary>
    ''' Same steps as LinkLabel1_LinkClicked: language settings first, then the fixed 1020 by 610
    ''' size, then Show.
    ''' </summary>
    Private Sub LinkLabel3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        frmeta.strCBOLANG = strCBOLANG
        frmeta.language = language
        frmeta.Size = New Size(1020, 610)
        frmeta.Show()
    End Sub

    ''' <summary>
    ''' Eingabe geändert (Aufstellung): the values calculated so far no longer fit the input, so
    ''' the table counts as not calculated (an export then writes only the read values) until
    ''' Berechnung runs again, and the status line asks for it.
    ''' </summary>
    Sub eingabeAenderung()
        ' The check leaves the status text alone when the results are already stale, so a series
        ' of changes sets it only once.
        If berechnetOK Then
            berechnetOK = False
            lblStatus_Anzeige.Text = res.Read_ResX(language, 365)
        End If
    End Sub

    ''' <summary>
    ''' Calls eingabeAenderung before testing Checked, so even a click that leaves the choice
    ''' unchanged marks the results as not calculated.
    ''' </summary>
    Private Sub radAUfisoliert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAUfisoliert.Click
        eingabeAenderung()
        If radAUfisoliert.Checked = True Then
            ' The three mounting choices set intAufstellung to 0.08 (radAUfisoliert), 0
            ' (radAuf3cmneu) or -0.08 (radAUFfrei), and each writes the same resource text to
            ' status panel 2 and to strAufstellung.
            intAufstellung = 0.08 '8cm in m umrechnen
            txtabgelesen.Panels(2).Text = res.Read_ResX(language, 185)
            strAufstellung = res.Read_ResX(language, 185)
        End If

    End Sub

    Private Sub radAuf3cmneu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAuf3cmneu.Click

        eingabeAenderung()
        If radAuf3cmneu.Checked = True Then
            intAufstellung = 0
            txtabgelesen.Panels(2).Text = res.Read_ResX(language, 184)
            strAufstellung = res.Read_ResX(language, 184)
        End If
    End Sub

    Private Sub radAUFfrei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAUFfrei.Click
        eingabeAenderung()

        If radAUFfrei.Checked = True Then
            intAufstellung = -0.08 '8cm in m umrechnen
            txtabgelesen.Panels(2).Text = res.Read_ResX(language, 183)
            strAufstellung = res.Read_ResX(language, 183)
        End If
    End Sub

    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Starts a new file load. All calculation state, counters and tables are cleared first, then
    ''' the file dialog opens, and the load itself is started through tmrStartLaden rather than
    ''' here.
    ''' </summary>
    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        berechnetOK = False
        buttonKickOff()
        Dim progressBar1 As New ProgressBar

        progressBar1.Maximum = 1001
        progressBar1.Minimum = 0
        progressBar1.Value = 1
        berechnetOK = False
        dayCounter = 0
        pageCounter = 0
        smaltable.Clear()
        ' table is reset before erstelleTabelle runs, so the reset cannot undo what
        ' erstelleTabelle builds.
        table.Reset()
        erstelleTabelle()
        resultAllTable.Clear()
        resultPartTable.Clear()
        intervall = 0
        menAnzWoche.Enabled = True
        menAnzMonat.Enabled = True
        menAnzgesZeit.Enabled = True
        ' Feste werte:
        aktuellerpfad = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
        With NeuDlg
            .InitialDirectory = speicherort
            .Filter = "SLD-Dateien (*.sld)|*.sld|Alle Dateien(*.*)|*.*"
            .Title = res.Read_ResX(language, 162)
            .RestoreDirectory = True
            ' Cancelling still leaves the state cleared above; it restores status text 144 in the
            ' regular font, hides ChartImpp and re-enables the form and the read-in button.
            If .ShowDialog() = DialogResult.Cancel Then
                MsgBox(res.Read_ResX(language, 163))
                lblStatus_Anzeige.Text = res.Read_ResX(language, 144)
                lblStatus_Anzeige.Font = regular
                ChartImpp.Visible = False
                Me.Enabled = True
                btnMesswerte_einlesen.Enabled = True
                Exit Sub
            Else
                strDateiname = .FileName
            End If

        End With
        ' strDateiname is already set when the timer is enabled, and this handler returns right
        ' after the status text changes to 164 in red.
        tmrStartLaden.Enabled = True

        lblStatus_Anzeige.Text = res.Read_ResX(language, 164)
        lblStatus_Anzeige.ForeColor = Color.Red

    End Sub

    ''' <summary>
    ''' Creates a new eta_frm on every click, so repeated clicks open separate windows, unlike the
    ''' handlers that reuse frmeta.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim INdummy As eta_frm
        INdummy = New eta_frm
        INdummy.Show()
        INdummy.BringToFront()
    End Sub

    Private Sub btnvergleichDatei1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnvergleichDatei1.Click
        Dim zwischenspeich As String

        ' The combo box is cleared before the dialog opens, so a cancelled dialog still leaves it
        ' empty.
        cbvergleich1.Items.Clear()
        cbvergleich1.Text = ""

        With OpenFileDialog1
            .InitialDirectory = speicherort
            .Filter = "SLD-Dateien (*.sld)|*.sld|Projektdaten (*.prj)|*.prj"
            .Title = "erste Vergleichsdateien laden!"

            If .ShowDialog() = DialogResult.Cancel Then
                MsgBox(res.Read_ResX(language, 163))
                Exit Sub
            Else
                zwischenspeich = .FileName
            End If

        End With

        ' Contains tests the whole path, so ".prj" anywhere in it selects the project branch; any
        ' other file is read as an SLD file with False as the second argument.
        If zwischenspeich.Contains(".prj") = True Then
            gpvergleich1.Enabled = True
            ' The flag and the group box state are set before loading, so they are already in
            ' place when Vergleich1prjladen runs.
            boolverglich1IstProjektDatei = True
            Vergleich1prjladen(zwischenspeich)
        Else
            boolverglich1IstProjektDatei = False
            gpvergleich1.Enabled = False
            vergleich1Dateilesen(zwischenspeich, False)
        End If

    End Sub

End Class
