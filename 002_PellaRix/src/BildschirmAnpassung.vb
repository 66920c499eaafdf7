' Resizes the main form to a given width and height, then maps that size to one of seven
' resolution menu entries and their layout routines. GroesseAnpassen first writes both values to
' frmPellaRix. It then tests the If/ElseIf branches from top to bottom, so the first matching
' range wins. Each branch sets one menu option's Checked to True and the other six to False, then
' calls the matching auf routine with the size. Sizes that match no range fall back to the
' 1280x800 entry.
Partial Public Class BildschirmAnpassung

    Inherits frmPellaRix

#Region "Größe anpassen"

    ''' <summary>
    ''' Takes the target size in pixels. Most branches accept a band around a nominal resolution,
    ''' but the 1024-wide and 1280x994 cases need exact values.
    ''' </summary>
    Sub GroesseAnpassen(ByVal intaufloesungBreit As Integer, ByVal intAufloesungHoch As Integer)

        ' The form is resized before any branch is chosen, so it already has the passed size when
        ' the layout routine runs.
        frmPellaRix.Width = intaufloesungBreit
        frmPellaRix.Height = intAufloesungHoch

        If intAufloesungHoch < 1100 And intAufloesungHoch > 1000 And intaufloesungBreit = 1920 Then

            ' Width exactly 1920 with height 1001 to 1099, e.g. 1920x1080 or 1920x1050. The
            ' comparisons are strict, so 1920x1000 and 1920x1200 miss this branch and reach the
            ' fallback.
            frmPellaRix.menopt1920x1080.Checked = True
            frmPellaRix.menopt1360x1024.Checked = False
            frmPellaRix.menopt1366x768.Checked = False
            frmPellaRix.menop1280x800.Checked = False
            frmPellaRix.menopt1600x900.Checked = False
            frmPellaRix.menopt1024x768.Checked = False
            frmPellaRix.menopt1280x1080.Checked = False
            auf1920x1080(intaufloesungBreit, intAufloesungHoch)

        ElseIf intAufloesungHoch = 738 And intaufloesungBreit = 1024 Then

            ' A 1024x738 size selects the same 1024x768 entry as the exact-768 branch further down
            ' and passes 738 through unchanged.
            frmPellaRix.menopt1920x1080.Checked = False
            frmPellaRix.menopt1360x1024.Checked = False
            frmPellaRix.menopt1366x768.Checked = False
            frmPellaRix.menop1280x800.Checked = False
            frmPellaRix.menopt1600x900.Checked = False
            frmPellaRix.menopt1024x768.Checked = True
            frmPellaRix.menopt1280x1080.Checked = False
            auf1024x768(intaufloesungBreit, intAufloesungHoch)

        ElseIf intaufloesungBreit = 1280 And intAufloesungHoch = 994 Then

            ' Only the exact size 1280x994 reaches the 1280x1080 entry. Other heights at width
            ' 1280 go to the 1280x800 branch or the fallback.
            frmPellaRix.menopt1920x1080.Checked = False
            frmPellaRix.menopt1360x1024.Checked = False
            frmPellaRix.menopt1366x768.Checked = False
            frmPellaRix.menop1280x800.Checked = False
            frmPellaRix.menopt1600x900.Checked = False
            frmPellaRix.menopt1024x768.Checked = False
            frmPellaRix.menopt1280x1080.Checked = True
            auf1280x1080(intaufloesungBreit, intAufloesungHoch)

        ElseIf intAufloesungHoch > 820 And intAufloesungHoch < 1060 And intaufloesungBreit > 1580 And intaufloesungBreit < 1690 Then

            ' Width 1581 to 1689 with height 821 to 1059, e.g. 1600x900 or 1680x1050, all map to
            ' the 1600x900 entry.
            frmPellaRix.menopt1920x1080.Checked = False
            frmPellaRix.menopt1360x1024.Checked = False
            frmPellaRix.menopt1366x768.Checked = False
            frmPellaRix.menop1280x800.Checked = False
            frmPellaRix.menopt1600x900.Checked = True
            frmPellaRix.menopt1024x768.Checked = False
            frmPellaRix.menopt1280x1080.Checked = False



            auf1600x900(intaufloesungBreit, intAufloesungHoch)

        ElseIf intAufloesungHoch = 768 And intaufloesungBreit = 1024 Then

            frmPellaRix.menopt1920x1080.Checked = False
            frmPellaRix.menopt1360x1024.Checked = False
            frmPellaRix.menopt1366x768.Checked = False
            frmPellaRix.menop1280x800.Checked = False
            frmPellaRix.menopt1600x900.Checked = False
            frmPellaRix.menopt1024x768.Checked = True
            frmPellaRix.menopt1280x1080.Checked = False

            auf1024x768(intaufloesungBreit, intAufloesungHoch)

        ElseIf intaufloesungBreit = 1280 And intAufloesungHoch < 775 And intAufloesungHoch > 680 Then

            ' Width 1280 with height 681 to 774, e.g. 1280x720 or 1280x768. A size of 1280x800
            ' misses this range but reaches the fallback, which checks the same entry.
            frmPellaRix.menopt1920x1080.Checked = False
            frmPellaRix.menopt1360x1024.Checked = False
            frmPellaRix.menopt1366x768.Checked = False
            frmPellaRix.menop1280x800.Checked = True
            frmPellaRix.menopt1600x900.Checked = False
            frmPellaRix.menopt1024x768.Checked = False
            frmPellaRix.menopt1280x1080.Checked = False

            auf1280x800(intaufloesungBreit, intAufloesungHoch)

        ElseIf intaufloesungBreit < 1400 And intaufloesungBreit > 1300 And intAufloesungHoch > 700 And intAufloesungHoch < 800 Then


            ' Width 1301 to 1399 with height 701 to 799, e.g. 1366x768 or 1360x768.
            frmPellaRix.menopt1920x1080.Checked = False
            frmPellaRix.menopt1360x1024.Checked = False
            frmPellaRix.menopt1366x768.Checked = True
            frmPellaRix.menop1280x800.Checked = False
            frmPellaRix.menopt1600x900.Checked = False
            frmPellaRix.menopt1024x768.Checked = False
            frmPellaRix.menopt1280x1080.Checked = False

            auf1366x768(intaufloesungBreit, intAufloesungHoch)

        ElseIf intaufloesungBreit < 1400 And intaufloesungBreit > 1300 And intAufloesungHoch > 810 And intAufloesungHoch < 1030 Then

            ' Same width band with height 811 to 1029, e.g. 1360x1024. Heights 800 to 810 in this
            ' band match neither branch and fall through.
            frmPellaRix.menopt1920x1080.Checked = False
            frmPellaRix.menopt1360x1024.Checked = True
            frmPellaRix.menopt1366x768.Checked = False
            frmPellaRix.menop1280x800.Checked = False
            frmPellaRix.menopt1600x900.Checked = False
            frmPellaRix.menopt1024x768.Checked = False
            frmPellaRix.menopt1280x1080.Checked = False

            auf1360x1024(intaufloesungBreit, intAufloesungHoch)

        Else

            ' Any other size, e.g. 800x600, checks the 1280x800 entry. The width is passed on
            ' unchanged, but the height argument is replaced by 800, while the form was already
            ' set to the original height above.
            frmPellaRix.menopt1920x1080.Checked = False
            frmPellaRix.menopt1360x1024.Checked = False
            frmPellaRix.menopt1366x768.Checked = False
            frmPellaRix.menop1280x800.Checked = True
            frmPellaRix.menopt1600x900.Checked = False
            frmPellaRix.menopt1024x768.Checked = False
            frmPellaRix.menopt1280x1080.Checked = False
            auf1280x800(intaufloesungBreit, 800)

        End If



    End Sub

#End Region


End Class
