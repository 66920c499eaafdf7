' Builds the two-quantity chart on ChartImpp from the tick state of seven quantity check boxes. A
' click on any box flips its tick, then checkboxcheck names the first and second ticked boxes in
' chc1String and chcStringa. Diagramm reads those names to set the title, both Y axes, the legends
' and each column's role in smaltable, which it then binds. checkcolor then colours the boxes to
' match the series. The names must be set before Diagramm runs, and Diagramm may clear them before
' checkcolor reads them.
Imports SysaVo.ChartFX

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads chc1String, chcStringa, the Checked state of the seven boxes and MenOptTempFahr, plus
    ''' the extremes held in the form's fields (ptotMax, tmesMax, minfmes and so on). From these it
    ''' configures ChartImpp completely on each call.
    ''' </summary>
    Public Sub Diagramm()
        ' Until boolberechnet is True nothing on the chart is touched; only the label text in the
        ' Else branch changes.
        If boolberechnet = True Then
            Dim daten As String
            With ChartImpp
                ' The chart starts hidden behind lblNoDiagram. The two are swapped back at the end
                ' only when at least one quantity box is ticked.
                .Visible = False
                lblNoDiagram.Visible = True

                ' ### Title ###
                Dim Titel As Title
                Titel = .Titles(0)
                ' xdoppio decides which name drives the primary axis: True sends chc1String to
                ' AxisY and chcStringa to AxisY2, False swaps them. Every ordered pair
                ' checkboxcheck can build matches one of the conditions below, so the False branch
                ' is reached with an empty chc1String or a pair in reverse box order.
                Dim xdoppio As Boolean = True
                If chc1String = "ChcPmppv" And chcStringa = "" Then
                    xdoppio = True
                   ElseIf (chc1String = "ChcImpp" And chcStringa = "ChcPmppv") Or (chc1String = "ChcImpp" And chcStringa = "") Then
                    xdoppio = True
                   ElseIf (chc1String = "ChcUmpp" And chcStringa = "ChcImpp") Or (chc1String = "ChcUmpp" And chcStringa = "ChcPmppv") Or (chc1String = "ChcUmpp" And chcStringa = "") Then
                    xdoppio = True
                   ElseIf (chc1String = "ChcPmpp" And chcStringa = "ChcUmpp") Or (chc1String = "ChcPmpp" And chcStringa = "ChcImpp") Or (chc1String = "ChcPmpp" And chcStringa = "ChcPmppv") Or (chc1String = "ChcPmpp" And chcStringa = "") Then
                    xdoppio = True
                Else
                    If (chc1String = "ChcTmod" And chcStringa = "ChcPmpp") Or (chc1String = "ChcTmod" And chcStringa = "ChcUmpp") Or (chc1String = "ChcTmod" And chcStringa = "ChcImpp") Or (chc1String = "ChcTmod" And chcStringa = "ChcPmppv") Or (chc1String = "ChcTmod" And chcStringa = "") Then
                        xdoppio = True
                    Else
                        If ((chc1String = "ChcTmes" And chcStringa = "ChcTmod") Or (chc1String = "ChcTmes" And chcStringa = "ChcPmpp") Or (chc1String = "ChcTmes" And chcStringa = "ChcUmpp") Or (chc1String = "ChcTmes" And chcStringa = "ChcImpp") Or (chc1String = "ChcTmes" And chcStringa = "ChcPmppv") Or (chc1String = "ChcTmes" And chcStringa = "ChcInverter") Or (chc1String = "ChcTmes" And chcStringa = "")) Then
                            xdoppio = True
                        ElseIf chc1String = "ChcPtot" Then
                            xdoppio = True
                        Else
                            ' Example: chc1String "" and chcStringa "" give False, so the first
                            ' Select below runs on "" and sets nothing.
                            xdoppio = False
                        End If
                    End If
                End If
                .ToolBar = False
                .ToolBarObj.RemoveAt(5, 11)
                Titel.Font = New Font("Arial", 14)
                Titel.Alignment = StringAlignment.Center
                .Gallery = Gallery.Area
                ' The X axis labels are shown as dates.
                .AxisX.LabelsFormat.Format = AxisFormat.Date

                .AxisX.Title.Font = New Font("Arial", 10, FontStyle.Regular)

                .AxisY.LabelsFormat.Decimals = 0
                .AxisY.TextColor = Color.Green
                .AxisY.Title.Font = New Font("Arial", 10, FontStyle.Regular)
                .AxisY.Title.TextColor = Color.Green
                .AxisY.Interlaced = True

                'chart legend/colors--------------
                Select Case (If(xdoppio = True, chc1String, chcStringa))
                    ' Each case pads the maximum of its quantity so the top of the curve is not
                    ' clipped. Example: ptotMax 1200 gives an axis from 0 to 1250.
                    Case "ChcPtot"
                        Titel.Text = res.Read_ResX(language, 264)
                        .AxisY.Max = ptotMax + 50
                        .AxisY.Min = 0
                        .AxisY.Title.Text = res.Read_ResX(language, 231) + vbLf + " "
                        .Series(0).Legend = res.Read_ResX(language, 225)
                    Case "ChcPmpp"
                        Titel.Text = res.Read_ResX(language, 265)
                        .AxisY.Max = pmppMax + 5
                        .AxisY.Min = 0
                        .AxisY.Title.Text = res.Read_ResX(language, 219) + vbLf + " "
                        .Series(0).Legend = res.Read_ResX(language, 217)

                    Case "ChcTmes"
                        ' With °F ticked, the Fahrenheit extremes and resource texts are used. The
                        ' minimum is one below the lowest value, so the lowest point sits above
                        ' the axis floor. Example: minfmes 40 and maxFtmes 95 give 39 to 107.
                        If MenOptTempFahr.Checked Then
                            Titel.Text = res.Read_ResX(language, 266)
                            .AxisY.Max = maxFtmes + 12
                            .AxisY.Min = minfmes - 1
                            .AxisY.Title.Text = res.Read_ResX(language, 332) + vbLf + " "
                            .Series(0).Legend = res.Read_ResX(language, 332)
                        Else
                            Titel.Text = res.Read_ResX(language, 266)
                            .AxisY.Max = tmesMax + 12
                            .AxisY.Min = mintmes - 1
                            .AxisY.Title.Text = res.Read_ResX(language, 224) + vbLf + " "
                            .Series(0).Legend = res.Read_ResX(language, 221)
                        End If
                    Case "ChcUmpp"
                        Titel.Text = res.Read_ResX(language, 267)
                        .AxisY.Max = maxumpp + 3
                        .AxisY.Min = 0
                        .AxisY.Title.Text = res.Read_ResX(language, 228) + vbLf + " "
                        .Series(0).Legend = res.Read_ResX(language, 226)
                    Case "ChcImpp"
                        Titel.Text = res.Read_ResX(language, 268)
                        ' This AxisY2 decimal setting is set back to 0 further down, before the
                        ' second quantity is handled. Two AxisY decimals for Impp come only from
                        ' the Impp-alone case below.
                        .AxisY2.LabelsFormat.Decimals = 2
                        .AxisY.Max = imppMax + 0.4
                        .AxisY.Min = 0
                        .AxisY.Title.Text = res.Read_ResX(language, 232) + vbLf + " "
                        .Series(0).Legend = res.Read_ResX(language, 230)
                    Case "ChcTmod"
                        If MenOptTempFahr.Checked Then
                            Titel.Text = res.Read_ResX(language, 269)
                            .AxisY.Max = maxFtmod + 12
                            .AxisY.Min = minfmod - 1
                            .AxisY.Title.Text = res.Read_ResX(language, 333) + vbLf + " "
                            .Series(0).Legend = res.Read_ResX(language, 333)
                        Else
                            Titel.Text = res.Read_ResX(language, 269)
                            .AxisY.Max = tmodMax + 12
                            .AxisY.Min = mintmes - 1
                            .AxisY.Title.Text = res.Read_ResX(language, 224) + vbLf + " "
                            .Series(0).Legend = res.Read_ResX(language, 222)
                        End If
                    Case "ChcPmppv"
                        Titel.Text = res.Read_ResX(language, 270)
                        .AxisY.Max = pmppVMax + 5
                        .AxisY.Min = 0
                        .AxisY.Title.Text = res.Read_ResX(language, 120) + vbLf + " "
                        .Series(0).Legend = res.Read_ResX(language, 127)

                    Case "chcInverter"
                        Titel.Text = "Inverter Out"
                        .AxisY.Max = pmppVMax + 5
                        .AxisY.Min = 0
                        .AxisY.Title.Text = "Inverter Out" + vbLf + " "
                        .Series(0).Legend = res.Read_ResX(language, 127)

                End Select

                'doppio chart--------------------------
                .AxisY2.Visible = True
                ' Blue matches Series(1)'s colour set below, so the secondary axis and its curve
                ' read as one pair.
                .AxisY2.TextColor = Color.Blue
                ' Decimals go back to 0 here so that only an Impp secondary (the ChcImpp case
                ' below) shows two decimals.
                .AxisY2.LabelsFormat.Decimals = 0
                .AxisY2.Title.Font = New Font("Arial", 10, FontStyle.Regular)
                .AxisY2.Title.TextColor = Color.Blue
                .AxisY2.TickMark = TickMark.Cross
                .AxisY2.MinorTickMark = TickMark.Cross
                .AxisY2.Gridlines = True
                .AxisY2.MinorGridlines = True
                .AxisY2.Grid.Color = Color.LightBlue

                ' daten is the name not used above. Example: chc1String "ChcPtot" and chcStringa
                ' "ChcPmpp" with xdoppio True give daten "ChcPmpp", which fills AxisY2 and
                ' Series(1).
                daten = If(xdoppio = False, chc1String, chcStringa)
                Select Case daten
                    Case "ChcPtot"
                        ' The suffix is appended to the primary title, so the finished title names
                        ' both quantities.
                        Titel.Text = Titel.Text + " " + res.Read_ResX(language, 271)
                        .AxisY2.Max = ptotMax + 5
                        .AxisY2.Min = 0
                        .AxisY2.Title.Text = res.Read_ResX(language, 231) + vbLf + " "
                        .Series(1).Legend = res.Read_ResX(language, 225)
                    Case "ChcPmpp"
                        Titel.Text = Titel.Text + " " + res.Read_ResX(language, 272)
                        .AxisY2.Max = pmppMax + 5
                        .AxisY2.Min = 0
                        .AxisY2.Title.Text = res.Read_ResX(language, 219) + vbLf + " "
                        .Series(1).Legend = res.Read_ResX(language, 217)

                    ' For a temperature as the second quantity, this case writes AxisY and
                    ' replaces the title instead of filling AxisY2. The pairs that reach it are
                    ' settled below: Tmes with Tmod shares the primary axis, and Ptot with Tmes or
                    ' Tmod is overridden.
                    Case "ChcTmes"
                        If MenOptTempFahr.Checked Then
                            Titel.Text = res.Read_ResX(language, 266)
                            .AxisY.Max = maxFtmes + 12
                            .AxisY.Min = minfmes - 1
                            .AxisY.Title.Text = res.Read_ResX(language, 332) + vbLf + " "
                            .Series(1).Legend = res.Read_ResX(language, 332)
                        Else
                            Titel.Text = res.Read_ResX(language, 266)
                            .AxisY.Max = tmesMax + 12
                            .AxisY.Min = mintmes - 1
                            .AxisY.Title.Text = res.Read_ResX(language, 224) + vbLf + " "
                            .Series(1).Legend = res.Read_ResX(language, 221)
                        End If
                    Case "ChcUmpp"
                        Titel.Text = Titel.Text + " " + res.Read_ResX(language, 274)
                        .AxisY2.Max = maxumpp + 3
                        .AxisY2.Min = 0
                        .AxisY2.Title.Text = res.Read_ResX(language, 228) + vbLf + " "
                        .Series(1).Legend = res.Read_ResX(language, 226)
                    Case "ChcImpp"
                        Titel.Text = Titel.Text + " " + res.Read_ResX(language, 275)
                        .AxisY2.LabelsFormat.Decimals = 2
                        .AxisY2.Max = imppMax + 0.3
                        .AxisY2.Min = 0
                        .AxisY2.Title.Text = res.Read_ResX(language, 232) + vbLf + " "
                        .Series(1).Legend = res.Read_ResX(language, 230)
                    Case "ChcTmod"
                        If MenOptTempFahr.Checked Then
                            Titel.Text = res.Read_ResX(language, 269)
                            .AxisY.Max = maxFtmod + 12
                            .AxisY.Min = minfmod - 1
                            .AxisY.Title.Text = res.Read_ResX(language, 333) + vbLf + " "
                            .Series(1).Legend = res.Read_ResX(language, 333)
                        Else
                            Titel.Text = res.Read_ResX(language, 269)
                            .AxisY.Max = tmodMax + 12
                            .AxisY.Min = mintmes - 1
                            .AxisY.Title.Text = res.Read_ResX(language, 224) + vbLf + " "
                            .Series(1).Legend = res.Read_ResX(language, 222)
                        End If
                    Case "ChcPmppv"
                        Titel.Text = Titel.Text + " " + res.Read_ResX(language, 277)
                        .AxisY2.Max = pmppVMax + 5
                        .AxisY2.Min = 0
                        .AxisY2.Title.Text = res.Read_ResX(language, 120) + vbLf + " "
                        .Series(1).Legend = res.Read_ResX(language, 127)

                    Case "ChcInverter"
                        Titel.Text = "Inverter"
                        .AxisY2.Max = pmppVMax + 5
                        .AxisY2.Min = 0
                        .AxisY2.Title.Text = "Inverter" + vbLf + " "
                        .Series(1).Legend = "Inverter"
                End Select

                'chart legend opt, colors and x coord display-----------------------
                .SerLegBox = True
                .SerLegBoxObj.Docked = Docked.Top
                .DataSourceSettings.DataStyle = DataStyle.WideStandard

                ' Both temperatures share one unit, so they are drawn against AxisY and AxisY2 is
                ' hidden. Example: Tmes with Tmod in °C leaves AxisY from mintmes-1 to tmodMax+12,
                ' written by the second Select.
                If (chc1String = "ChcTmes" And chcStringa = "ChcTmod") Or (chc1String = "ChcTmod" And chcStringa = "ChcTmes") Then
                    .AxisY2.Visible = False
                    .Series(0).YAxis = YAxis.Primary
                    .Series(1).YAxis = YAxis.Primary
                Else
                    .Series(0).YAxis = YAxis.Primary
                    .Series(1).YAxis = YAxis.Secondary
                End If

                ' Impp alone has no second axis, so AxisY itself gets two decimals and a tighter
                ' pad. Example: imppMax 8.5 gives a maximum of 8.6, not the 8.9 set by the first
                ' Select.
                If (chc1String = "ChcImpp" And chcStringa = "") Then
                    .AxisY2.Visible = False
                    .AxisY.LabelsFormat.Decimals = 2
                    .AxisY.Max = imppMax + 0.1
                    .AxisY.Min = 0
                End If

                ' With no second name, Series(1) is hidden, so a single ticked box draws one
                ' curve.
                If chcStringa = "" Then
                    .Series(0).Visible = True
                    .Series(1).Visible = False
                Else
                    .Series(0).Visible = True
                    .Series(1).Visible = True
                End If

                ' Ptot paired with Tmes gets fixed axes whichever name came first: Ptot limits on
                ' AxisY, the measured temperature on AxisY2 with a pad of 8 instead of 12. The
                ' Ptot title set first is replaced by the temperature title in both branches.
                If (chc1String = "ChcPtot" And chcStringa = "ChcTmes") Or (chc1String = "ChcTmes" And chcStringa = "ChcPtot") Then
                    Titel.Text = res.Read_ResX(language, 264)
                    .AxisY.Max = ptotMax + 50
                    .AxisY.Min = 0
                    .AxisY.Title.Text = res.Read_ResX(language, 231) + vbLf + " "
                    .Series(1).Legend = res.Read_ResX(language, 225)

                    If MenOptTempFahr.Checked Then
                        Titel.Text = res.Read_ResX(language, 266)
                        .AxisY2.Max = maxFtmes + 8
                        .AxisY2.Min = minfmes - 1
                        .AxisY2.Title.Text = res.Read_ResX(language, 332) + vbLf + " "
                        .Series(0).Legend = res.Read_ResX(language, 332)
                    Else
                        Titel.Text = res.Read_ResX(language, 266)
                        .AxisY2.Max = tmesMax + 8
                        .AxisY2.Min = mintmes - 1
                        .AxisY2.Title.Text = res.Read_ResX(language, 224) + vbLf + " "
                        .Series(0).Legend = res.Read_ResX(language, 221)
                    End If

                End If

                ' Same override for power paired with module temperature, with the title, limits and
                ' legend of Tmod.
                If (chc1String = "ChcPtot" And chcStringa = "ChcTmod") Or (chc1String = "ChcTmod" And chcStringa = "ChcPtot") Then
                    Titel.Text = res.Read_ResX(language, 264)
                    .AxisY.Max = ptotMax + 50
                    .AxisY.Min = 0
                    .AxisY.Title.Text = res.Read_ResX(language, 231) + vbLf + " "
                    .Series(1).Legend = res.Read_ResX(language, 225)
                    If MenOptTempFahr.Checked Then
                        Titel.Text = res.Read_ResX(language, 269)
                        ' Example: maxFtmod 120 and minfmod 50 give AxisY2 from 49 to 128.
                        .AxisY2.Max = maxFtmod + 8
                        .AxisY2.Min = minfmod - 1
                        .AxisY2.Title.Text = res.Read_ResX(language, 333) + vbLf + " "
                        .Series(0).Legend = res.Read_ResX(language, 333)
                    Else
                        Titel.Text = res.Read_ResX(language, 269)
                        .AxisY2.Max = tmodMax + 8
                        .AxisY2.Min = mintmes - 1
                        .AxisY2.Title.Text = res.Read_ResX(language, 224) + vbLf + " "
                        .Series(0).Legend = res.Read_ResX(language, 222)
                    End If

                End If


                ' Green for the primary and blue for the secondary series matches the axis colours
                ' above and the box colours set by checkcolor.
                .Series(0).Color = Color.Green
                .Series(1).Color = Color.Blue

                ' Each column of smaltable gets a role: column 0 Category and column 1 X, then
                ' columns 2 to 7 and 9 for Ptot, Tmes, Tmod, Pmpp, Umpp, Impp and Pmppv. Each of
                ' those is Y only while its box is ticked and Category otherwise.
                .DataType(0) = DataType.Category
                .DataType(1) = DataType.X
                ' Visible is reset here and set True by any ticked box, so with nothing ticked the
                ' chart stays hidden and the label stays shown.
                .Visible = False
                If ChcPtot.Checked Then
                    .DataType(2) = DataType.Y
                    .Visible = True
                Else
                    .DataType(2) = DataType.Category
                End If

                If ChcTmes.Checked Then
                    .DataType(3) = DataType.Y
                    .Visible = True
                Else
                    .DataType(3) = DataType.Category
                End If

                If ChcTmod.Checked Then
                    .DataType(4) = DataType.Y
                    .Visible = True
                Else
                    .DataType(4) = DataType.Category
                End If

                If ChcPmpp.Checked Then
                    .DataType(5) = DataType.Y
                    .Visible = True
                Else
                    .DataType(5) = DataType.Category
                End If

                If ChcUmpp.Checked Then
                    .DataType(6) = DataType.Y
                    .Visible = True
                Else
                    .DataType(6) = DataType.Category
                End If

                If ChcImpp.Checked Then
                    .DataType(7) = DataType.Y
                    .Visible = True
                Else
                    .DataType(7) = DataType.Category
                End If

                ' Column 8 is never given the Y role, whatever is ticked.
                .DataType(8) = DataType.Category

                If ChcPmppv.Checked Then
                    .DataType(9) = DataType.Y
                    .Visible = True
                Else
                    .DataType(9) = DataType.Category
                End If

                ' With °F the ticked temperatures are drawn from Ftmes and Ftmod (10, 11) in place of
                ' Tmes and Tmod (3, 4).
                .DataType(10) = If(MenOptTempFahr.Checked, .DataType(3), DataType.Category)
                ' The Fahrenheit columns copy the roles just given to columns 3 and 4, so these
                ' lines must follow those checks.
                .DataType(11) = If(MenOptTempFahr.Checked, .DataType(4), DataType.Category)
                If MenOptTempFahr.Checked Then
                    .DataType(3) = DataType.Category
                    .DataType(4) = DataType.Category
                End If
                ' Column 13 is set to Category; column 12 is not given a role here.
                .DataType(13) = DataType.Category
                ' The chart reads smaltable's default view with the roles set above.
                .DataSource = smaltable.DefaultView   ' datatable

                ' Equal names, empty ones included, are both cleared, so a duplicate is not
                ' carried into checkcolor or the next call.
                If chcStringa = chc1String Then
                    chcStringa = ""
                    chc1String = ""
                End If

                If .Visible = True Then
                    lblNoDiagram.Visible = False
                End If

            End With

        Else
            ' When no calculation has run, only the label text changes; the chart keeps whatever
            ' state it had.
            lblNoDiagram.Text = res.Read_ResX(language, 365)
        End If
    End Sub

    ''' <summary>
    ''' The seven quantity boxes have AutoCheck off: a click ticks or unticks the box itself, as
    ''' chcausschnitt_Click does for ChcPmppv, and the chart is drawn anew.
    ''' </summary>
    Private Sub ChcGroesse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChcPtot.Click, ChcTmes.Click, ChcTmod.Click, ChcPmpp.Click, ChcUmpp.Click, ChcImpp.Click, ChcPmppv.Click
        ' The handler is attached only to the seven quantity boxes, so the cast to CheckBox holds.
        Dim kasten As CheckBox = CType(sender, CheckBox)
        buttonKickOff()
        ' An Indeterminate box falls to the Else branch and becomes Checked.
        If kasten.CheckState = CheckState.Checked Then
            kasten.CheckState = CheckState.Unchecked
        Else
            kasten.CheckState = CheckState.Checked
        End If
        chcString = kasten.Name
        ' The order matters: the tick is flipped first so checkboxcheck sees it, Diagramm needs
        ' the fresh names, and checkcolor runs last because Diagramm may clear those names.
        checkboxcheck()
        Diagramm()
        checkcolor()
        buttonKickOn()
    End Sub

    ''' <summary>
    ''' chc1String is the first, chcStringa the second ticked quantity in the order of the boxes
    ''' and of the table columns (Ptot, Tmes, Tmod, Pmpp, Umpp, Impp, Pmppv); "" where there is
    ''' none. Diagramm puts the first on the primary and the second on the secondary axis.
    ''' </summary>
    Sub checkboxcheck()
        ' Both names are cleared on each call so an unticked box does not keep its place.
        chc1String = ""
        chcStringa = ""
        ' The array order, not the click order, picks the primary quantity. Example: ticking Umpp
        ' and then Tmes gives chc1String "ChcTmes" and chcStringa "ChcUmpp". A third ticked box
        ' gets neither name.
        For Each kasten As CheckBox In New CheckBox() {ChcPtot, ChcTmes, ChcTmod, ChcPmpp, ChcUmpp, ChcImpp, ChcPmppv}
            If kasten.Checked Then
                If chc1String = "" Then
                    chc1String = kasten.Name
                ElseIf chcStringa = "" Then
                    chcStringa = kasten.Name
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Colours the two charted quantities as Diagramm colours their series and axes: the first
    ''' green, the second blue; every other box black.
    ''' </summary>
    Sub checkcolor()
        ' A ticked box beyond the first two gets black, like every unticked box.
        For Each kasten As CheckBox In New CheckBox() {ChcPtot, ChcTmes, ChcTmod, ChcPmpp, ChcUmpp, ChcImpp, ChcPmppv}
            If kasten.Checked And kasten.Name = chc1String Then
                kasten.ForeColor = Color.Green
            ElseIf kasten.Checked And kasten.Name = chcStringa Then
                kasten.ForeColor = Color.Blue
            Else
                kasten.ForeColor = Color.Black
            End If
        Next
    End Sub

End Class
