' Event handlers for the main form's controls, which change shared form state first and then call
' the form's redraw routines. The navigation buttons move pageCounter back by a day, week or month
' span, redraw through Blaettern, Blaettern7 or Blaettern31, and store the new position in
' pageViewMerker. The comparison controls shift or pick the day in vergleich1Starttag or
' vergleich2Starttag and rebuild that diagram for the window from 00:00:01 to 23:59:59. Other
' handlers cover printing a window image, owner-drawn tabs, language switching through flag
' pictures or the menu, and the view-mode checkboxes. Flags such as sprachenmerker, einlesenOK and
' Anzeigenmerker decide whether a handler stops after updating only the visible controls.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms

Imports System.Data
Imports System.Data.SqlClient
Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

#Region " Controls"

#Region " Vor-Zurück-Buttons"
    ''' <summary>
    ''' Steps the view backwards, by 3 in day mode, 7 in week mode and 30 in month mode, then
    ''' redraws and stores the position in pageViewMerker. The month checkbox handler later resumes
    ''' from pageViewMerker.
    ''' </summary>
    Private Sub btnFrwd_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFrwd.Click
        buttonKickOff()
        ' Each display mode has its own block, and each block exits the Sub early when pageCounter
        ' reaches zero or below.
        If menAnzTag.Checked Then
            pageCounter = pageCounter - 3
            ' In day mode a counter of 2 becomes -1. Blaettern still runs, and -1 is stored
            ' without being reset to 0.
            If pageCounter <= 0 Then
                Blaettern()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 160)) ' "Minimale Darstellungszeit eines Tages!")
                Exit Sub
            Else
                Blaettern()
                pageViewMerker = pageCounter
            End If
        End If

        ' Worked example for week mode: pageCounter 10 becomes 3, Blaettern7 redraws and
        ' pageViewMerker becomes 3. A counter of 5 becomes -2 and takes the branch below.
        If menAnzWoche.Checked Then
            pageCounter = pageCounter - 7
            If pageCounter <= 0 Then
                ' Blaettern7 runs while pageCounter still holds the negative value. The reset to 0
                ' happens only afterwards, so the stored position starts from 0 on the next step.
                Blaettern7()
                pageCounter = 0
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 160)) 'Minimale Darstellungszeit eines Tages!")
                Exit Sub
            Else
                Blaettern7()
                pageViewMerker = pageCounter
            End If
        End If

        ' Month mode steps by a flat 30 and redraws through Blaettern31. As in week mode, a result
        ' at or below zero is clamped to 0 after the redraw.
        If menAnzMonat.Checked Then
            pageCounter = pageCounter - 30
            If pageCounter <= 0 Then
                Blaettern31()
                pageCounter = 0
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 160)) 'Minimale Darstellungszeit eines Tages!")
                Exit Sub
            Else
                Blaettern31()
                pageViewMerker = pageCounter
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves comparison diagram 2 one day back and rebuilds it for that day. Any exception from the
    ''' date arithmetic or the rebuild is caught and discarded.
    ''' </summary>
    Private Sub btnvergleichzurück_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnvergleichzurück.Click
        Try
            ' The shifted date is stored before the rebuild, so the later checkbox redraws use the
            ' same day.
            vergleich2Starttag = vergleich2Starttag.AddDays(-1)
            If boolverglich2IstProjektDatei = True Then
                ' The end of the day is passed first and the start second, both built from the
                ' date's string form. "-" is passed as the direction and -1 as the index, whereas
                ' the combo box handlers pass an empty direction and the selected index.
                VergleichsDia2Erstellen(CStr(vergleich2Starttag) + " 23:59:59", CStr(vergleich2Starttag) + " 00:00:01", True, "-", -1)
            Else
                VergleichsDia2Erstellen(CStr(vergleich2Starttag) + " 23:59:59", CStr(vergleich2Starttag) + " 00:00:01", False, "-", -1)
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Mirror of the previous handler: moves comparison diagram 2 one day forward and passes "+" as
    ''' the direction.
    ''' </summary>
    Private Sub btnvergleich2vor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnvergleich2vor.Click
        Try
            vergleich2Starttag = vergleich2Starttag.AddDays(1)
            If boolverglich2IstProjektDatei = True Then
                VergleichsDia2Erstellen(CStr(vergleich2Starttag) + " 23:59:59", CStr(vergleich2Starttag) + " 00:00:01", True, "+", -1)
            Else
                VergleichsDia2Erstellen(CStr(vergleich2Starttag) + " 23:59:59", CStr(vergleich2Starttag) + " 00:00:01", False, "+", -1)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moves comparison diagram 1 one day forward. It uses the diagram-1 date and project-file
    ''' flag, so the two diagrams move independently.
    ''' </summary>
    Private Sub btnvergleich1vor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnvergleich1vor.Click
        Try
            vergleich1Starttag = vergleich1Starttag.AddDays(1)
            If boolverglich1IstProjektDatei = True Then
                VergleichsDia1Erstellen(CStr(vergleich1Starttag) + " 23:59:59", CStr(vergleich1Starttag) + " 00:00:01", True, "+", -1)
            Else
                VergleichsDia1Erstellen(CStr(vergleich1Starttag) + " 23:59:59", CStr(vergleich1Starttag) + " 00:00:01", False, "+", -1)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moves comparison diagram 1 one day back and passes "-" as the direction.
    ''' </summary>
    Private Sub btnvergleich1zurück_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnvergleich1zurück.Click
        Try
            vergleich1Starttag = vergleich1Starttag.AddDays(-1)
            If boolverglich1IstProjektDatei = True Then
                VergleichsDia1Erstellen(CStr(vergleich1Starttag) + " 23:59:59", CStr(vergleich1Starttag) + " 00:00:01", True, "-", -1)
            Else
                VergleichsDia1Erstellen(CStr(vergleich1Starttag) + " 23:59:59", CStr(vergleich1Starttag) + " 00:00:01", False, "-", -1)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Jumps comparison diagram 1 to the day picked in the combo box. It passes the selected index,
    ''' unlike the step buttons, which pass -1.
    ''' </summary>
    Private Sub cbvergleich1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbvergleich1.SelectedIndexChanged
        Try
            Dim x As Integer = cbvergleich1.SelectedIndex
            ' With Option Strict Off the selected item is converted to the date field at run time.
            ' An item that cannot be converted throws, and the empty Catch swallows it without a
            ' redraw.
            vergleich1Starttag = cbvergleich1.SelectedItem

            If boolverglich1IstProjektDatei = True Then
                VergleichsDia1Erstellen(CStr(vergleich1Starttag) + " 23:59:59", CStr(vergleich1Starttag) + " 00:00:01", True, "", CInt(x))
            Else
                VergleichsDia1Erstellen(CStr(vergleich1Starttag) + " 23:59:59", CStr(vergleich1Starttag) + " 00:00:01", False, "", CInt(x))
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same as the diagram-1 combo box handler, but for the diagram-2 date, flag and combo box.
    ''' </summary>
    Private Sub cbvergleich2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbvergleich2.SelectedIndexChanged
        Try
            Dim x As Integer = cbvergleich2.SelectedIndex
            vergleich2Starttag = cbvergleich2.SelectedItem

            If boolverglich2IstProjektDatei = True Then
                VergleichsDia2Erstellen(CStr(vergleich2Starttag) + " 23:59:59", CStr(vergleich2Starttag) + " 00:00:01", True, "", CInt(x))
            Else
                VergleichsDia2Erstellen(CStr(vergleich2Starttag) + " 23:59:59", CStr(vergleich2Starttag) + " 00:00:01", False, "", CInt(x))
            End If

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region " Allgemeines"


#Region "Menüeinträge"

#Region "Datei"


    ''' <summary>
    ''' Prints an image of the active window in landscape after the user confirms the print dialog.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click

        ' Display the print dialog.
        Dim result As DialogResult
        ' The dialog's result alone decides whether printing happens. The printer chosen there is
        ' not read in this handler.
        result = PrintDialog1.ShowDialog()


        If result = Windows.Forms.DialogResult.OK Then
            SendKeys.Send("%({PRTSC})")
            SendKeys.Flush()

            ' Alt+PrintScreen copies only the active window to the clipboard. Flush lets that key
            ' press be processed before the clipboard is read. If no bitmap arrives, the screen copy
            ' of MakeScreenShot takes its place.
            ' Unter X11 legt Alt+Druck kein Bild in die Zwischenablage: dann die eigene Schirmkopie
            If Clipboard.GetDataObject() Is Nothing OrElse Not Clipboard.GetDataObject().GetDataPresent("Bitmap") Then
                bild = MakeScreenShot()
            Else
                bild = Clipboard.GetDataObject().GetData("Bitmap", True)
            End If
            ' Sets the bitmap's resolution metadata to 60 DPI. Drawing routines that honour the
            ' image resolution then scale it to a larger physical size than at screen DPI.
            bild.SetResolution(60, 60)

            ' The page settings are set before Print. The captured image waits in the form field
            ' bild until the print job is drawn.
            PrintDocument2.DefaultPageSettings.Landscape = True
            ' Monos Vorschau lässt ihren PreviewPrintController am Dokument: gedruckt wird mit dem Standard
            PrintDocument2.PrintController = New System.Drawing.Printing.StandardPrintController
            ' Print runs the whole print job synchronously and raises the document's page events
            ' during the call.
            PrintDocument2.Print()

            ' Wenn Drucken abgebrochen wird:
        Else
            ' Only a cancelled dialog reaches this branch. The message text is fixed German and is
            ' not read from the resource table.
            MessageBox.Show("Drucken abgebrochen")
        End If

    End Sub

#End Region

#End Region


    ''' <summary>
    ''' Owner-draws each tab header of Register: orange for the selected tab, white for the others,
    ''' with centred black text.
    ''' </summary>
    Private Sub Register_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Register.DrawItem
        ' e.Index selects the page whose header is being drawn, and also the rectangle fetched
        ' below.
        Dim curTabPage As TabPage = Register.TabPages(e.Index) ' Jetziger TabItem

        ' Zeichnet das dem TabItem entsprechende Rechteck
        Dim tabSize As Rectangle = Register.GetTabRect(e.Index)

        ' Both brushes are disposed at the end of the handler. The colours set here and in the
        ' selection branch are replaced by the name comparison further down before any filling
        ' happens.
        Dim backBrush As New SolidBrush(Color.White)
        Dim FontBrush As New SolidBrush(Color.Black)

        ' Centring on both axes keeps the text in the middle even after the rectangle is rotated
        ' for side tabs.
        Dim stringFormat As New StringFormat()
        stringFormat.Alignment = StringAlignment.Center
        stringFormat.LineAlignment = StringAlignment.Center

        ' Füllen des zuvor Rechtecks
        If (e.State And DrawItemState.Selected) <> 0 Then
            backBrush.Color = Color.White
            FontBrush.Color = Color.Black
            ' A selected tab grows by 2 pixels on each side, for example 80x20 becomes 84x24, so
            ' it stands out from its neighbours.
            tabSize.Inflate(2, 2)
        End If

        ' auslesen von Font und Alignment Properties
        If Register.Alignment = TabAlignment.Left Or Register.Alignment = TabAlignment.Right Then
            ' For side tabs the Graphics is rotated around the tab's centre: 270 degrees for left
            ' tabs and 90 degrees for right tabs.
            Dim flip As Single = 90
            If Register.Alignment = TabAlignment.Left Then flip = 270
            ' Integer division finds the centre. A tab at (0,100) sized 20x80 has its centre at
            ' (10,140).
            Dim p As New PointF(tabSize.Left + tabSize.Width \ 2, tabSize.Top + tabSize.Height \ 2)
            e.Graphics.TranslateTransform(p.X, p.Y)
            e.Graphics.RotateTransform(flip)
            ' After the translation the rectangle is rebuilt around the origin with width and
            ' height swapped. The 20x80 tab becomes (-40,-10) sized 80x20, so the text runs along
            ' the tab's length.
            tabSize = New Rectangle(-tabSize.Height \ 2, -tabSize.Width \ 2, tabSize.Height, tabSize.Width)
        End If

        ' The highlight comes from comparing page names with the selected tab, not from e.State.
        ' Two pages with the same Name would both be drawn orange.
        If curTabPage.Name.Equals(Register.SelectedTab.Name) Then
            ' RGB 255,140,0 is an orange background.
            backBrush.Color = Color.FromArgb(&HFF, &H8C, &H0)
        Else
            backBrush.Color = Color.White
        End If
        ' The fill uses the possibly rotated rectangle. ResetTransform afterwards stops the
        ' rotation from carrying over into the next tab drawn on the same Graphics.
        e.Graphics.FillRectangle(backBrush, tabSize)
        ' Text des Items zeichnen
        e.Graphics.DrawString(curTabPage.Text, e.Font, FontBrush, tabSize, stringFormat)

        ' Reset
        e.Graphics.ResetTransform()
        ' Wird zur Erhöhung der Performance benötigt!
        backBrush.Dispose()
        FontBrush.Dispose()
    End Sub


    ''' <summary>
    ''' Opens a fixed web address with the operating system's default handler. The Unix branch
    ''' starts xdg-open with the address as its argument.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        ' Process.Start with a web address opens it in the default browser; Mono 6.8 does not run
        ' the desktop's opener for it, so under Linux xdg-open is started with the address.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", "http://www.pv-anbieter.example")
        Else
            System.Diagnostics.Process.Start("http://www.pv-anbieter.example")
        End If
    End Sub

    ''' <summary>
    ''' Redraws comparison diagram 1 when this series checkbox changes, but only once data for
    ''' diagram 1 has been loaded. The stored project-file flag is passed instead of a literal True
    ''' or False.
    ''' </summary>
    Private Sub cbVergleich1Ptot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVergleich1Ptot.CheckedChanged
        ' Without this guard, toggling checkboxes before loading would build a diagram from an
        ' unset date.
        If Vergleich1Dtaeigeladen = True Then
            VergleichsDia1Erstellen(CStr(vergleich1Starttag) + " 23:59:59", CStr(vergleich1Starttag) + " 00:00:01", boolverglich1IstProjektDatei, "", -1)
        End If
    End Sub
    Private Sub cbVergleich1tmes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVergleich1tmes.CheckedChanged
        If Vergleich1Dtaeigeladen = True Then
            VergleichsDia1Erstellen(CStr(vergleich1Starttag) + " 23:59:59", CStr(vergleich1Starttag) + " 00:00:01", boolverglich1IstProjektDatei, "", -1)
        End If
    End Sub
    Private Sub cbVergleich1U_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVergleich1U.CheckedChanged
        If Vergleich1Dtaeigeladen = True Then
            VergleichsDia1Erstellen(CStr(vergleich1Starttag) + " 23:59:59", CStr(vergleich1Starttag) + " 00:00:01", boolverglich1IstProjektDatei, "", -1)
        End If
    End Sub
    Private Sub cbVergleich1I_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVergleich1I.CheckedChanged
        If Vergleich1Dtaeigeladen = True Then
            VergleichsDia1Erstellen(CStr(vergleich1Starttag) + " 23:59:59", CStr(vergleich1Starttag) + " 00:00:01", boolverglich1IstProjektDatei, "", -1)
        End If
    End Sub
    Private Sub cbVergleich1Pmpp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVergleich1Pmpp.CheckedChanged
        If Vergleich1Dtaeigeladen = True Then
            VergleichsDia1Erstellen(CStr(vergleich1Starttag) + " 23:59:59", CStr(vergleich1Starttag) + " 00:00:01", boolverglich1IstProjektDatei, "", -1)
        End If
    End Sub
    ''' <summary>
    ''' The diagram-2 checkboxes behave like the diagram-1 ones, but use Vergleich2Dtaeigeladen,
    ''' vergleich2Starttag and boolverglich2IstProjektDatei.
    ''' </summary>
    Private Sub cbVergleich2Ptot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVergleich2Ptot.CheckedChanged
        If Vergleich2Dtaeigeladen = True Then
            VergleichsDia2Erstellen(CStr(vergleich2Starttag) + " 23:59:59", CStr(vergleich2Starttag) + " 00:00:01", boolverglich2IstProjektDatei, "", -1)
        End If
    End Sub
    Private Sub cbVergleich2Tmes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVergleich2Tmes.CheckedChanged
        If Vergleich2Dtaeigeladen = True Then
            VergleichsDia2Erstellen(CStr(vergleich2Starttag) + " 23:59:59", CStr(vergleich2Starttag) + " 00:00:01", boolverglich2IstProjektDatei, "", -1)
        End If
    End Sub
    Private Sub cbVergleich2U_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVergleich2U.CheckedChanged
        If Vergleich2Dtaeigeladen = True Then
            VergleichsDia2Erstellen(CStr(vergleich2Starttag) + " 23:59:59", CStr(vergleich2Starttag) + " 00:00:01", boolverglich2IstProjektDatei, "", -1)
        End If
    End Sub
    Private Sub cbVergleich2I_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVergleich2I.CheckedChanged
        If Vergleich2Dtaeigeladen = True Then
            VergleichsDia2Erstellen(CStr(vergleich2Starttag) + " 23:59:59", CStr(vergleich2Starttag) + " 00:00:01", boolverglich2IstProjektDatei, "", -1)
        End If
    End Sub
    Private Sub cbVergleich2pmpp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVergleich2pmpp.CheckedChanged
        If Vergleich2Dtaeigeladen = True Then
            VergleichsDia2Erstellen(CStr(vergleich2Starttag) + " 23:59:59", CStr(vergleich2Starttag) + " 00:00:01", boolverglich2IstProjektDatei, "", -1)
        End If
    End Sub

    ''' <summary>
    ''' A double click is forwarded to the single-click handler, so both open the same address.
    ''' </summary>
    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick
        PictureBox1_Click(sender, e)
    End Sub

#End Region


    ' Infofenster Diagramm Modulkennlinien 
    Private Sub LinkLabel3_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        ' Show makes the dialog modeless, so the main form stays usable while it is open.
        DialogModulkennlinie.Show()
    End Sub
    Private Sub LinkLabel4_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        DialogWRKennlinie.Show()
    End Sub

    ''' <summary>
    ''' Opens the custom inverter window only when the box becomes checked. Unchecking does nothing
    ''' here.
    ''' </summary>
    Private Sub cbBenDefWRnutzen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbBenDefWRnutzen.CheckedChanged

        If cbBenDefWRnutzen.Checked = True Then
            ' The current language name and language setting are copied to frmwr before Show, so
            ' the window opens in the language already chosen.
            frmwr.strCBOLANG = strCBOLANG
            frmwr.language = language
            frmwr.Show()
        End If

    End Sub


    ''' <summary>
    ''' Shows the module info dialog modelessly.
    ''' </summary>
    Private Sub LinkLabel5_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        DialogModulinfo.Show()
    End Sub


    ''' <summary>
    ''' ButtonBorderStyle.None tells DrawBorder to draw no border line in the given colour.
    ''' </summary>
    Private Sub gbmodulsuche_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles gbmodulsuche.Paint
        Dim rahmen As Rectangle = gbmodulsuche.ClientRectangle
        ControlPaint.DrawBorder(e.Graphics, rahmen, Color.White, ButtonBorderStyle.None)
    End Sub


    Private Sub GrpQualitaet_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GrpQualitaet.Paint
        Dim rahmen As Rectangle = GrpQualitaet.ClientRectangle
        ControlPaint.DrawBorder(e.Graphics, rahmen, Color.White, ButtonBorderStyle.None)
    End Sub

    ''' <summary>
    ''' The extended module view opens only after a solar module has been chosen, which
    ''' boolSolarmodulgewählt records. Otherwise a resource message is shown and nothing opens.
    ''' </summary>
    Private Sub btnModulanzerweitert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModulanzerweitert.Click
        If boolSolarmodulgewählt = True Then
            eta_frm.Show()
        Else
            MessageBox.Show(res.Read_ResX(language, 574)) 'Bitte zuerst ein Modul auswählen!
        End If
    End Sub

    ''' <summary>
    ''' Same stepping logic as btnFrwd_Click_1, except that day mode steps back by 1 instead of 3.
    ''' Week and month mode step by 7 and 30 as there.
    ''' </summary>
    Private Sub btnrwd2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrwd2.Click
        buttonKickOff()
        If menAnzTag.Checked = True Then
            ' Worked example: pageCounter 1 becomes 0, so Blaettern redraws, 0 is stored and the
            ' message appears.
            pageCounter = pageCounter - 1
            If pageCounter <= 0 Then
                Blaettern()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 160)) ' "Minimale Darstellungszeit eines Tages!")
                Exit Sub
            Else
                Blaettern()
                pageViewMerker = pageCounter
            End If
        End If

        ' The week and month blocks clamp a non-positive counter to 0 after redrawing. The day
        ' block above stores the value unchanged.
        If menAnzWoche.Checked = True Then
            pageCounter = pageCounter - 7
            If pageCounter <= 0 Then
                Blaettern7()
                pageCounter = 0
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 160)) 'Minimale Darstellungszeit eines Tages!")
                Exit Sub
            Else
                Blaettern7()
                pageViewMerker = pageCounter
            End If
        End If

        If menAnzMonat.Checked = True Then
            pageCounter = pageCounter - 30
            If pageCounter <= 0 Then
                Blaettern31()
                pageCounter = 0
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 160)) 'Minimale Darstellungszeit eines Tages!")
                Exit Sub
            Else
                Blaettern31()
                pageViewMerker = pageCounter
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the monitoring window and then moves it to a fixed point. Because Location is set
    ''' after Show, the window may briefly appear at its default position first.
    ''' </summary>
    Private Sub btnanlagenueberwachung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnanlagenueberwachung.Click
        frmAnlagenueber.Show()
        frmAnlagenueber.Location = New System.Drawing.Point(275, 394)
    End Sub


#Region "Sprachen Auswahl"

    Private Sub radalle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Switches the interface to German. The same pattern repeats for the other four flags.
    ''' </summary>
    Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click

        ' The chosen flag gets a single-line border and the other four lose theirs. This marking
        ' happens even when the handler exits at the sprachenmerker check.
        PictureBox3.BorderStyle = BorderStyle.FixedSingle
        PictureBox4.BorderStyle = BorderStyle.None
        PictureBox5.BorderStyle = BorderStyle.None
        PictureBox6.BorderStyle = BorderStyle.None
        PictureBox7.BorderStyle = BorderStyle.None

        ' While sprachenmerker is False only the flag border changes, and no language is loaded.
        If sprachenmerker = False Then Exit Sub
        menOptSprEn.Checked = False
        menOptSprDe.Checked = True
        menOptSprFr.Checked = False
        menOptSprEs.Checked = False
        menOptSprIt.Checked = False
        ' strCBOLANG must be set before read_Language, since it names the language to read.
        strCBOLANG = "Deutsch"
        read_Language()

        ' The diagram and the three custom tables are rebuilt after the language is read, so their
        ' texts appear in the new language.
        erstelleDiagramm()

        addcustomsmaltable()
        addcustomresultalltable()
        addcustomresulttable()

        ' Date settings are applied only when einlesenOK is True. Otherwise the handler stops
        ' after the tables are rebuilt.
        If einlesenOK = False Then Exit Sub
        datumseinstellung()
    End Sub


    ''' <summary>
    ''' Switches to English. After read_Language it goes straight to the date settings, without the
    ''' diagram and table rebuild that the other flag handlers do.
    ''' </summary>
    Private Sub PictureBox7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox7.Click
        PictureBox3.BorderStyle = BorderStyle.None
        PictureBox4.BorderStyle = BorderStyle.None
        PictureBox5.BorderStyle = BorderStyle.None
        PictureBox6.BorderStyle = BorderStyle.None
        PictureBox7.BorderStyle = BorderStyle.FixedSingle

        If sprachenmerker = False Then Exit Sub
        menOptSprEn.Checked = True
        menOptSprDe.Checked = False
        menOptSprFr.Checked = False
        menOptSprEs.Checked = False
        menOptSprIt.Checked = False
        strCBOLANG = "English"
        read_Language()
        If einlesenOK = False Then Exit Sub
        datumseinstellung()
    End Sub
    ''' <summary>
    ''' Switches to Spanish, in the same order as the German handler.
    ''' </summary>
    Private Sub PictureBox6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox6.Click
        PictureBox3.BorderStyle = BorderStyle.None
        PictureBox4.BorderStyle = BorderStyle.None
        PictureBox5.BorderStyle = BorderStyle.None
        PictureBox6.BorderStyle = BorderStyle.FixedSingle
        PictureBox7.BorderStyle = BorderStyle.None

        If sprachenmerker = False Then Exit Sub
        menOptSprEn.Checked = False
        menOptSprDe.Checked = False
        menOptSprFr.Checked = False
        menOptSprEs.Checked = True
        menOptSprIt.Checked = False
        strCBOLANG = "Espanol"
        read_Language()

        erstelleDiagramm()

        addcustomsmaltable()
        addcustomresultalltable()
        addcustomresulttable()

        If einlesenOK = False Then Exit Sub
        datumseinstellung()
    End Sub
    ''' <summary>
    ''' Switches to French, in the same order as the German handler.
    ''' </summary>
    Private Sub PictureBox5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox5.Click
        PictureBox3.BorderStyle = BorderStyle.None
        PictureBox4.BorderStyle = BorderStyle.None
        PictureBox5.BorderStyle = BorderStyle.FixedSingle
        PictureBox6.BorderStyle = BorderStyle.None
        PictureBox7.BorderStyle = BorderStyle.None

        If sprachenmerker = False Then Exit Sub
        menOptSprEn.Checked = False
        menOptSprDe.Checked = False
        menOptSprFr.Checked = True
        menOptSprEs.Checked = False
        menOptSprIt.Checked = False
        strCBOLANG = "French"
        read_Language()

        erstelleDiagramm()

        addcustomsmaltable()
        addcustomresultalltable()
        addcustomresulttable()

        If einlesenOK = False Then Exit Sub
        datumseinstellung()
    End Sub
    ''' <summary>
    ''' Switches to Italian, in the same order as the German handler.
    ''' </summary>
    Private Sub PictureBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Click
        PictureBox3.BorderStyle = BorderStyle.None
        PictureBox4.BorderStyle = BorderStyle.FixedSingle
        PictureBox5.BorderStyle = BorderStyle.None
        PictureBox6.BorderStyle = BorderStyle.None
        PictureBox7.BorderStyle = BorderStyle.None

        If sprachenmerker = False Then Exit Sub
        menOptSprEn.Checked = False
        menOptSprDe.Checked = False
        menOptSprFr.Checked = False
        menOptSprEs.Checked = False
        menOptSprIt.Checked = True
        strCBOLANG = "Italiano"
        read_Language()

        erstelleDiagramm()

        addcustomsmaltable()
        addcustomresultalltable()
        addcustomresulttable()

        If einlesenOK = False Then Exit Sub
        datumseinstellung()
    End Sub

    ''' <summary>
    ''' Opens the start-date window modelessly.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        frmstartdatum.Show()
    End Sub

    ''' <summary>
    ''' Opens the storage-location window modelessly.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        frmspeicherort.Show()
    End Sub

    ''' <summary>
    ''' Shows regMeltevo modelessly.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        regMeltevo.Show()
    End Sub

    ' Sprachmenü: dieselbe Umschaltung wie die Flaggen
    Private Sub menOptSprDe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOptSprDe.Click
        ' Passing the picture box as sender makes a menu choice behave exactly like clicking the
        ' flag. Setting Checked inside that handler does not raise Click again, so no loop occurs.
        PictureBox3_Click(PictureBox3, e)
    End Sub
    Private Sub menOptSprEn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOptSprEn.Click
        PictureBox7_Click(PictureBox7, e)
    End Sub
    Private Sub menOptSprEs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOptSprEs.Click
        PictureBox6_Click(PictureBox6, e)
    End Sub
    Private Sub menOptSprFr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOptSprFr.Click
        PictureBox5_Click(PictureBox5, e)
    End Sub
    Private Sub menOptSprIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOptSprIt.Click
        PictureBox4_Click(PictureBox4, e)
    End Sub
#End Region


#Region "Sichtbarkeit Tabs für Kunde"

    ''' <summary>
    ''' Switches to the whole-period view: the other view checkboxes and menu items are cleared, all
    ''' six navigation buttons are hidden, and Blaetternall draws the full range.
    ''' </summary>
    Private Sub cbanzeigegesamt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbanzeigegesamt.CheckedChanged

        If cbanzeigegesamt.Checked = True Then
            ' Unchecking the other boxes raises their CheckedChanged events. The month handler
            ' acts only when its box is checked, so unchecking it does nothing there.
            cbanzeigetag.Checked = False
            cbanzeigemonat.Checked = False
            cbanzegewoche.Checked = False
            ' The other checkboxes are cleared before this gate. When Anzeigenmerker is False, the
            ' flags, menus and buttons stay as they were.
            If Anzeigenmerker = False Then Exit Sub


            grpanzeigeds.Visible = True
            Ggeszeit = True
            Mmonat = False
            Wwoche = False
            Ttag = False

            menAnzgesZeit.Checked = True
            menAnzMonat.Checked = False
            menAnzTag.Checked = False
            menAnzWoche.Checked = False
            ' The whole-period view has nothing to page through, so every forward and back button
            ' is hidden.
            btnRwd.Visible = False
            btnFwd.Visible = False
            btnFfwd.Visible = False
            btnFrwd.Visible = False
            btnfwd2.Visible = False
            btnrwd2.Visible = False
            ' With no rows in table nothing is drawn, and the status text stays unchanged.
            If table.Rows.Count < 1 Then Exit Sub
            If menAnzgesZeit.Checked Then
                ' Blaetternall receives 100, and panel 5 of the status bar is set from the
                ' resource table afterwards.
                Blaetternall(100)
                txtabgelesen.Panels(5).Text = res.Read_ResX(language, 190) 'Ausschnitt
            End If

        End If
    End Sub

    ''' <summary>
    ''' Switches to the month view and resumes at the last stored page position. Unlike the
    ''' whole-period handler, this one has no Anzeigenmerker gate.
    ''' </summary>
    Private Sub cbanzeigemonat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbanzeigemonat.CheckedChanged

        If cbanzeigemonat.Checked = True Then
            cbanzeigegesamt.Checked = False
            cbanzeigetag.Checked = False
            cbanzegewoche.Checked = False
            menAnzMonat.Checked = True
            menAnzgesZeit.Checked = False
            menAnzTag.Checked = False
            menAnzWoche.Checked = False
            grpanzeigeds.Visible = False
            Ggeszeit = False
            Mmonat = True
            Wwoche = False
            Ttag = False

            ' The navigation buttons stay hidden on the input tab and the all-results tab. On
            ' every other tab they are shown.
            If Register.SelectedTab.Name = "tabEingabe" Or Register.SelectedTab.Name = "tabResultall" Then
                btnRwd.Visible = False
                btnFwd.Visible = False
                btnFfwd.Visible = False
                btnFrwd.Visible = False
                btnfwd2.Visible = False
                btnrwd2.Visible = False
            Else
                btnRwd.Visible = True
                btnFwd.Visible = True
                btnFfwd.Visible = True
                btnFrwd.Visible = True
                btnfwd2.Visible = True
                btnrwd2.Visible = True
                ' The two single-step buttons get their captions from the resource table each time
                ' the month view is chosen, so they follow the current language.
                btnrwd2.Text = res.Read_ResX(language, 556) 'Vortag
                btnfwd2.Text = res.Read_ResX(language, 555) 'Folgetag
                ' BringToFront puts the buttons above any controls that overlap them at the same
                ' place on the form.
                btnRwd.BringToFront()
                btnFwd.BringToFront()
                btnFfwd.BringToFront()
                btnFrwd.BringToFront()
                btnfwd2.BringToFront()
                btnrwd2.BringToFront()
            End If
            ' With an empty table the view flags and buttons are already set, but the redraw is
            ' skipped.
            If table.Rows.Count < 1 Then Exit Sub

            If menAnzMonat.Checked Then
                ' Restoring pageCounter from pageViewMerker makes the month view open at the
                ' position last stored by a navigation button, for example 3 after a week step
                ' from 10.
                pageCounter = pageViewMerker
                Blaettern31()
                txtabgelesen.Panels(5).Text = res.Read_ResX(language, 190) 'Ausschnitt
            End If

        End If
    End Sub

#End Region


#End Region
End Class
