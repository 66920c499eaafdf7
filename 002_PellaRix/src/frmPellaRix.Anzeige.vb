' Drives the form's view modes, window-size menu, forward paging, loss inputs and update check.
' The week and day boxes keep one view active by setting the check boxes, menu check marks and the
' Ggeszeit/Mmonat/Wwoche/Ttag flags together. They then show or hide the paging buttons by tab,
' copy table into smaltable and redraw from pageViewMerker. btnfwd2 reads which menu view is
' checked, moves pageCounter by 1, 7 or 30 and calls the matching Blaettern routine, storing the
' position back in pageViewMerker. The loss boxes and the update item each feed a shared field or
' download routine.
Imports System.Data
Imports System.Windows.Forms

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    Private Sub cbanzegewoche_CheckedChanged(sender As Object, e As EventArgs) Handles cbanzegewoche.CheckedChanged
        ' Only checking acts; unchecking does nothing. Setting the other boxes False below raises
        ' their CheckedChanged, and those handlers stop at their own If, so the handlers do not
        ' bounce back and forth.
        If cbanzegewoche.Checked Then
            'alle anderen ausgrauen
            cbanzeigegesamt.Checked = False
            cbanzeigemonat.Checked = False
            cbanzeigetag.Checked = False
            menAnzWoche.Checked = True
            menAnzMonat.Checked = False
            menAnzTag.Checked = False
            grpanzeigeds.Visible = False
            menAnzgesZeit.Checked = False
            ' The four flags and the menu check marks are set together, so after this block the
            ' week view is the only one marked in each place.
            Ggeszeit = False
            Mmonat = False
            Wwoche = True
            Ttag = False

            ' Paging buttons are hidden on the input tab and the overall results tab, and shown on
            ' every other tab.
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
                ' The secondary buttons get week captions from the language resources; the day
                ' view loads different resource IDs for the same buttons.
                btnrwd2.Text = res.Read_ResX(language, 554)
                btnfwd2.Text = res.Read_ResX(language, 553)
                ' BringToFront raises each button in the z-order so controls that overlap it
                ' cannot cover it.
                btnRwd.BringToFront()
                btnFwd.BringToFront()
                btnFfwd.BringToFront()
                btnFrwd.BringToFront()
                btnfwd2.BringToFront()
                btnrwd2.BringToFront()
            End If


            ' With an empty table nothing is copied or drawn and the status panel keeps its old
            ' text, but the flags and buttons above are already switched.
            If table.Rows.Count < 1 Then
                Exit Sub
            Else

            End If
            ' smaltable is emptied and then refilled with every row of table. The filter applies
            ' only to its DefaultView, so all rows stay in the table and anything bound to the
            ' view shows just the rows with nummer 0.
            smaltable.Clear()
            smaltable.DefaultView.RowFilter = "nummer=0"
            For i As Integer = 0 To table.Rows.Count - 1
                smaltable.ImportRow(table.Rows(i))
            Next
            ' menAnzWoche was checked at the top of this branch, so drawing resumes at the stored
            ' page pageViewMerker rather than at the first day.
            If menAnzWoche.Checked = True Then
                pageCounter = pageViewMerker
                Blaettern7()
            End If
            ' Status bar panel index 5 shows the caption of the active view.
            txtabgelesen.Panels(5).Text = res.Read_ResX(language, 192)
        End If
    End Sub
    Private Sub cbanzeigetag_CheckedChanged(sender As Object, e As EventArgs) Handles cbanzeigetag.CheckedChanged
        If cbanzeigetag.Checked Then
            cbanzeigegesamt.Checked = False
            cbanzeigemonat.Checked = False
            cbanzegewoche.Checked = False
            menAnzTag.Checked = True
            menAnzMonat.Checked = False
            menAnzgesZeit.Checked = False
            grpanzeigeds.Visible = False
            menAnzWoche.Checked = False
            Ggeszeit = False
            Mmonat = False
            Wwoche = False
            Ttag = True

            ' Unlike the week view, the day view also hides the paging buttons while dayCounter is
            ' 0.
            If dayCounter = 0 Or Register.SelectedTab.Name = "tabEingabe" Or Register.SelectedTab.Name = "tabResultall" Then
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
                btnrwd2.Text = res.Read_ResX(language, 444)
                btnfwd2.Text = res.Read_ResX(language, 443)
                btnRwd.BringToFront()
                btnFwd.BringToFront()
                btnFfwd.BringToFront()
                btnFrwd.BringToFront()
                btnfwd2.BringToFront()
                btnrwd2.BringToFront()
            End If


            If table.Rows.Count < 1 Then
                Exit Sub
            Else

            End If
            smaltable.Clear()
            smaltable.DefaultView.RowFilter = "nummer=0"
            Dim row As DataRow = table.NewRow
            For i As Long = 0 To table.Rows.Count - 1
                smaltable.ImportRow(table.Rows(i))
            Next
            If menAnzTag.Checked = True Then
                pageCounter = pageViewMerker
                ' Same resume step as the week view, but through the single-day routine Blaettern.
                Blaettern()
            End If
            txtabgelesen.Panels(5).Text = res.Read_ResX(language, 191)
        End If
    End Sub

    ''' <summary>
    ''' Each window-size handler checks its own item and unchecks the six others, so one size stays
    ''' marked. It then resizes the form and passes the same width and height to a new
    ''' BildschirmAnpassung instance.
    ''' </summary>
    Private Sub MenuItem15_Click_1(sender As System.Object, e As System.EventArgs) Handles menopt1360x1024.Click
        Me.menopt1360x1024.Checked = True
        Me.menopt1366x768.Checked = False
        Me.menop1280x800.Checked = False
        Me.menopt1600x900.Checked = False
        Me.menopt1920x1080.Checked = False
        Me.menopt1024x768.Checked = False
        Me.menopt1280x1080.Checked = False

        Dim oBAn As New BildschirmAnpassung

        ' The form becomes 1360 by 990, not 1024 pixels high, and the same 990 is passed on.
        Me.Size = New Size(1360, 990)
        oBAn.auf1360x1024(1360, 990)
    End Sub
    Private Sub MenuItem14_Click_2(sender As System.Object, e As System.EventArgs) Handles menopt1366x768.Click
        Me.menopt1366x768.Checked = True
        Me.menopt1360x1024.Checked = False
        Me.menop1280x800.Checked = False
        Me.menopt1600x900.Checked = False
        Me.menopt1920x1080.Checked = False
        Me.menopt1024x768.Checked = False
        Me.menopt1280x1080.Checked = False
        Dim oBAn As New BildschirmAnpassung
        Me.Size = New Size(1366, 768)
        oBAn.auf1366x768(1366, 768)
    End Sub
    Private Sub MenuItem15_Click(sender As System.Object, e As System.EventArgs) Handles menop1280x800.Click
        Me.menop1280x800.Checked = True
        Me.menopt1360x1024.Checked = False
        Me.menopt1366x768.Checked = False
        Me.menopt1600x900.Checked = False
        Me.menopt1920x1080.Checked = False
        Me.menopt1024x768.Checked = False
        Me.menopt1280x1080.Checked = False
        Dim oBAn As New BildschirmAnpassung
        Me.Size = New Size(1280, 800)
        oBAn.auf1280x800(1280, 800)
    End Sub
    Private Sub MenuItem14_Click(sender As System.Object, e As System.EventArgs) Handles menopt1600x900.Click
        Me.menopt1600x900.Checked = True
        Me.menopt1360x1024.Checked = False
        Me.menopt1366x768.Checked = False
        Me.menop1280x800.Checked = False
        Me.menopt1920x1080.Checked = False
        Me.menopt1024x768.Checked = False
        Me.menopt1280x1080.Checked = False
        Dim oBAn As New BildschirmAnpassung
        Me.Size = New Size(1600, 900)
        oBAn.auf1600x900(1600, 900)
    End Sub
    Private Sub menopt1920x1080_Click(sender As System.Object, e As System.EventArgs) Handles menopt1920x1080.Click
        Me.menopt1920x1080.Checked = True
        Me.menopt1360x1024.Checked = False
        Me.menopt1366x768.Checked = False
        Me.menop1280x800.Checked = False
        Me.menopt1600x900.Checked = False
        Me.menopt1024x768.Checked = False
        Me.menopt1280x1080.Checked = False
        Dim oBAn As New BildschirmAnpassung
        Me.Size = New Size(1920, 1080)
        oBAn.auf1920x1080(1920, 1080)
    End Sub
    Private Sub MenuItem14_Click_1(sender As System.Object, e As System.EventArgs) Handles menopt1024x768.Click
        Me.menopt1024x768.Checked = True
        Me.menopt1360x1024.Checked = False
        Me.menopt1366x768.Checked = False
        Me.menop1280x800.Checked = False
        Me.menopt1600x900.Checked = False
        Me.menopt1920x1080.Checked = False
        Me.menopt1280x1080.Checked = False
        Dim oBAn As New BildschirmAnpassung
        Me.Size = New Size(1024, 768)
        oBAn.auf1024x768(1024, 768)
    End Sub
    Private Sub menopt1280x1080_Click(sender As System.Object, e As System.EventArgs) Handles menopt1280x1080.Click
        Me.menopt1280x1080.Checked = True
        Me.menopt1360x1024.Checked = False
        Me.menopt1366x768.Checked = False
        Me.menop1280x800.Checked = False
        Me.menopt1600x900.Checked = False
        Me.menopt1920x1080.Checked = False
        Me.menopt1024x768.Checked = False
        Dim oBAn As New BildschirmAnpassung
        ' As with the 1360 item, the height used is 990, not 1080.
        Me.Size = New Size(1280, 990)
        oBAn.auf1280x1080(1280, 990)
    End Sub
    ''' <summary>
    ''' buttonKickOff runs before any step. The three checks are separate Ifs, and the view handlers
    ''' keep one menu view checked, so one step runs per click.
    ''' </summary>
    Private Sub btnfwd2_Click(sender As Object, e As EventArgs) Handles btnfwd2.Click

        buttonKickOff()

        If menAnzTag.Checked = True Then
            ' Day step: with dayCounter 5 and pageCounter 3, the counter becomes 4 and 4 < 5 just
            ' draws. The next click gives 5 >= 5, draws and shows the end message. pageCounter is
            ' not capped, so later clicks keep counting past dayCounter and show the message each
            ' time.
            pageCounter += 1
            If pageCounter >= dayCounter Then
                Blaettern()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 178))
                Exit Sub
            Else
                Blaettern()
                pageViewMerker = pageCounter
            End If

        End If
        If menAnzWoche.Checked = True Then
            pageCounter = pageCounter + 7
            ' The end message comes with the page that holds the last day: with dayCounter 20,
            ' stepping from 7 to 14 gives 14 + 7 = 21 > 20, so Blaettern7 draws the last seven days,
            ' the page is stored and then the end message shows.
            If pageCounter + 7 > dayCounter Then
                Blaettern7()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 178))
                Exit Sub
            Else
                Blaettern7()
                pageViewMerker = pageCounter
            End If

        End If
        If menAnzMonat.Checked = True Then
            ' Month paging moves 30 days but tests the end with +31 and >=. With dayCounter 100,
            ' 30 becomes 60 and 60 + 31 = 91 < 100 just draws. Then 90 + 31 = 121 >= 100 draws and
            ' shows the end message.
            pageCounter = pageCounter + 30
            If pageCounter + 31 >= dayCounter Then
                Blaettern31()
                pageViewMerker = pageCounter
                MessageBox.Show(res.Read_ResX(language, 178))
                Exit Sub
            Else
                Blaettern31()
                pageViewMerker = pageCounter
            End If

        End If

    End Sub

    ''' <summary>
    ''' MenuItem9 shows the txtabgelesen status bar and MenuItem17 hides it.
    ''' </summary>
    Private Sub MenuItem9_Click_1(sender As System.Object, e As System.EventArgs) Handles MenuItem9.Click
        txtabgelesen.Visible = True


    End Sub
    Private Sub MenuItem17_Click(sender As System.Object, e As System.EventArgs) Handles MenuItem17.Click
        txtabgelesen.Visible = False

    End Sub
    Private Sub tboVerluste1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles tboVerlust1.ValueChanged
        Try
            ' Each box reads Value: in ValueChanged its Text still shows the old value. Verluste
            ' runs after every change, including the fallback.
            intVerlust1 = Convert.ToDouble(tboVerlust1.Value)
        Catch ex As Exception
            intVerlust1 = 0
        End Try

        Verluste()

    End Sub
    ''' <summary>
    ''' Follows the first loss box: the value goes into its own field, 0 if conversion throws, and
    ''' then Verluste recomputes.
    ''' </summary>
    Private Sub tboVerlust2_ValueChanged(sender As System.Object, e As System.EventArgs) Handles tboVerlust2.ValueChanged

        Try
            intVerlust2 = CDbl(tboVerlust2.Value)
        Catch ex As Exception
            intVerlust2 = 0
        End Try
        Verluste()
    End Sub
    Private Sub tboVerlust4_ValueChanged(sender As System.Object, e As System.EventArgs) Handles tboVerlust4.ValueChanged

        Try
            intVerlust4 = CDbl(tboVerlust4.Value)
        Catch ex As Exception
            intVerlust4 = 0
        End Try
        Verluste()
    End Sub
    Private Sub tboVerlust5_ValueChanged(sender As System.Object, e As System.EventArgs) Handles tboVerlust5.ValueChanged

        Try
            intVerlust5 = CDbl(tboVerlust5.Value)
        Catch ex As Exception
            intVerlust5 = 0
        End Try
        Verluste()
    End Sub
    Private Sub tboVerlust6_ValueChanged(sender As System.Object, e As System.EventArgs) Handles tboVerlust6.ValueChanged

        Try
            intVerlust6 = CDbl(tboVerlust6.Value)
        Catch ex As Exception
            intVerlust6 = 0
        End Try
        Verluste()
    End Sub

    'automatische Updates 
    Private Sub menoptupdate_Click(sender As System.Object, e As System.EventArgs) Handles menoptupdate.Click
        ' The update check is a chain of steps. First MVupdate.txt is downloaded. If that returns
        ' False, nothing is shown at all. Otherwise dateiöffnenUndPruefen checks it against
        ' MeineVersion. True leads to the yes/no prompt and False to the information box.
        Try
            Dim odown As New ftpdown
            Dim bolret As Boolean
            Dim dlgret As DialogResult
            bolret = odown.dateidown("MVupdate.txt", "")
            If bolret Then
                bolret = odown.dateiöffnenUndPruefen(MeineVersion)
                If bolret Then
                    dlgret = MessageBox.Show(res.Read_ResX(language, 584), res.Read_ResX(language, 584), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If dlgret = Windows.Forms.DialogResult.Yes Then
                        ' OSversion selects the 32-bit or 64-bit executable by exact string match.
                        ' Any other value downloads nothing and shows no message, and so does
                        ' answering No.
                        If OSversion.Equals("32 Bit Version") Then
                            bolret = odown.dateidown("PellaRix2x32.exe", "PellaRix2x32.exe")
                            If bolret = True Then
                                ' The success text ends with propfad, so the user sees the folder
                                ' path after the second resource line.
                                MessageBox.Show(res.Read_ResX(language, 582) & vbNewLine & res.Read_ResX(language, 583) & propfad, res.Read_ResX(language, 581), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        ElseIf OSversion.Equals("64 Bit Version") Then
                            bolret = odown.dateidown("PellaRix2x64.exe", "PellaRix2x64.exe")
                            If bolret = True Then
                                MessageBox.Show(res.Read_ResX(language, 582) & vbNewLine & res.Read_ResX(language, 583) & propfad, res.Read_ResX(language, 581), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        Else

                        End If
                    Else

                    End If
                Else
                    MessageBox.Show(res.Read_ResX(language, 579), "Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Any exception anywhere in the chain shows the same message as a False version check,
            ' so the user cannot tell the two apart.
            MessageBox.Show(res.Read_ResX(language, 579), "Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
