' Sets up how four DataGrid controls on the form lay out their columns: a measurement table in
' dgSmaltable2, two result tables with the same seven-column layout, and a two-column project data
' table. Each method builds a DataGridTableStyle and one column style per field, matched to the
' bound table by MappingName. It sets the width, alignment, empty-cell text and header of each
' column, adds the columns in display order, and attaches the style to its grid. Some headers come
' from res.Read_ResX using the form's current language, so those captions follow the selected
' language.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


    ''' <summary>
    ''' Builds the read-only measurement grid using dgcolfarbe column styles. Besides the usual
    ''' column settings these also take NewColor, and some take a Format.
    ''' </summary>
    Private Sub addcustomsmaltable()
        ' Create a DataGridTableStyle.
        Dim ts1 As New DataGridTableStyle


        ts1.AlternatingBackColor = Color.LightCyan


        Dim cs1 As New dgcolfarbe
        Dim cs1b As New dgcolfarbe
        Dim cs1c As New dgcolfarbe
        Dim cs1d As New dgcolfarbe
        Dim que1 As New dgcolfarbe

        Dim cs2 As New dgcolfarbe

        Dim que2 As New dgcolfarbe
        Dim cs3 As New dgcolfarbe
        Dim cs3b As New dgcolfarbe
        Dim cs4 As New dgcolfarbe

        Dim cs5 As New dgcolfarbe
        Dim cs6 As New dgcolfarbe
        Dim cs7 As New dgcolfarbe
        Dim cs8 As New dgcolfarbe

        ' Each MappingName must match a column name of the bound table exactly. A style whose name
        ' is not found is not shown, so renaming a data column requires the same change here.
        cs1.MappingName = "Nummer"
        cs1b.MappingName = "Zeit"
        cs1c.MappingName = "Ptot"
        cs1d.MappingName = "Tmes"
        que1.MappingName = "Tmod"

        cs2.MappingName = "Pmpp"

        que2.MappingName = "Umpp"
        cs3.MappingName = "Impp"
        cs3b.MappingName = "Eta"
        cs4.MappingName = "Pmppv"

        cs5.MappingName = "Ftmes"
        cs6.MappingName = "Ftmod"

        ' Widths are in pixels. Nummer is 40, Zeit is 120 and the other ten mapped columns are 100
        ' each, so the row is 1160 pixels wide.
        cs1.Width = 40
        cs1b.Width = 120
        cs1c.Width = 100
        cs1d.Width = 100
        que1.Width = 100
        cs2.Width = 100
        que2.Width = 100
        cs3.Width = 100
        cs3b.Width = 100

        cs4.Width = 100
        cs5.Width = 100
        cs6.Width = 100


        cs1.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs1b.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs1c.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs1d.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        que1.Alignment = System.Windows.Forms.HorizontalAlignment.Center

        cs2.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        que2.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs3.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs3b.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs4.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs5.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs6.Alignment = System.Windows.Forms.HorizontalAlignment.Center

        ' An empty NullText shows DBNull cells as blank instead of the column style's default
        ' "(null)". Nummer, Zeit and Ptot are not given this setting, so they keep the default.
        cs1d.NullText = ""
        que1.NullText = ""
        cs2.NullText = ""
        que2.NullText = ""
        cs3.NullText = ""
        cs3b.NullText = ""
        cs4.NullText = ""
        cs5.NullText = ""
        cs6.NullText = ""
        cs7.NullText = ""

        cs8.NullText = "00.00"


        ' As a .NET custom numeric pattern, "00.00" pads to at least two integer digits and rounds
        ' to two decimals, so 5.678 shows as 05.68 and 123.4 as 123.40. Eta is not listed here and
        ' shows its values with default formatting.
        cs1d.Format = "00.00"
        que1.Format = "00.00"
        cs3.Format = "00.00"
        cs2.Format = "00.00"
        que2.Format = "00.00"
        cs4.Format = "00.00"
        cs5.Format = "00.00"
        cs6.Format = "00.00"

        ' Colours are set per column group: white for Nummer and Zeit, IndianRed for Ptot, Tmes
        ' and Ftmes, and LightGreen for the rest. Eta is given no colour.
        cs1.NewColor = System.Drawing.Color.White
        cs1b.NewColor = System.Drawing.Color.White
        cs1c.NewColor = System.Drawing.Color.IndianRed
        cs1d.NewColor = System.Drawing.Color.IndianRed
        que1.NewColor = System.Drawing.Color.LightGreen
        cs2.NewColor = System.Drawing.Color.LightGreen
        que2.NewColor = System.Drawing.Color.LightGreen
        cs3.NewColor = System.Drawing.Color.LightGreen
        cs4.NewColor = System.Drawing.Color.LightGreen
        cs5.NewColor = System.Drawing.Color.IndianRed
        cs6.NewColor = System.Drawing.Color.LightGreen


        ' Most captions are literal text with the unit in brackets and two trailing spaces. Only
        ' the time and Eta captions are localized through Read_ResX.
        cs1.HeaderText = "Nr.  "
        cs1b.HeaderText = res.Read_ResX(language, 198)
        cs1c.HeaderText = "Ptot [W/m²]  "
        cs1d.HeaderText = "Tmes [°C]  "
        que1.HeaderText = "Tmod [°C]  "
        cs2.HeaderText = "Pmpp [W]  "
        que2.HeaderText = "Umpp [V]  "
        cs3.HeaderText = "Impp [A]  "
        cs3b.HeaderText = res.Read_ResX(language, 199)
        cs4.HeaderText = "Pout [W]  "
        cs5.HeaderText = "Tmes [°F]  "
        cs6.HeaderText = "Tmod [°F]  "

        ' Columns appear left to right in the order they are added, giving twelve visible columns.
        ' Reordering these lines reorders the grid.
        ts1.GridColumnStyles.Add(cs1)
        ts1.GridColumnStyles.Add(cs1b)
        ts1.GridColumnStyles.Add(cs1c)
        ts1.GridColumnStyles.Add(cs1d)
        ts1.GridColumnStyles.Add(que1)
        ts1.GridColumnStyles.Add(cs2)
        ts1.GridColumnStyles.Add(que2)
        ts1.GridColumnStyles.Add(cs3)
        ts1.GridColumnStyles.Add(cs3b)

        ts1.GridColumnStyles.Add(cs4)
        ts1.GridColumnStyles.Add(cs5)
        ts1.GridColumnStyles.Add(cs6)


        ' Without row headers or sorting, rows stay in the order of the bound data. ReadOnly
        ' blocks editing in every column of this style.
        ts1.RowHeadersVisible = False
        ts1.AllowSorting = False
        ts1.ReadOnly = True

        ' Add the DataGridTableStyle instances to 
        ' the GridTableStylesCollection of the DataGrid. 
        dgSmaltable2.Enabled = True
        ' Clearing first makes a repeated call replace the previous style instead of adding a
        ' second one.
        dgSmaltable2.TableStyles.Clear() ' Mono nimmt keinen zweiten TableStyle gleichen MappingNames an
        dgSmaltable2.TableStyles.Add(ts1)

    End Sub


    ''' <summary>
    ''' Lays out the overall result grid as seven text columns: a label, then three value/unit pairs
    ''' for total, average and maximum.
    ''' </summary>
    Private Sub addcustomresultalltable()
        ' Create a DataGridTableStyle.
        Dim ts1 As New DataGridTableStyle


        ts1.AlternatingBackColor = Color.LightCyan


        Dim cs2 As New DataGridTextBoxColumn()
        Dim cs3 As New DataGridTextBoxColumn()
        Dim cs4 As New DataGridTextBoxColumn()

        Dim cs5 As New DataGridTextBoxColumn()
        Dim cs6 As New DataGridTextBoxColumn()
        Dim cs7 As New DataGridTextBoxColumn()
        Dim cs8 As New DataGridTextBoxColumn()


        cs2.MappingName = "Bezeichnung"
        cs3.MappingName = "Gesamt"
        cs4.MappingName = "Einheit1"


        cs5.MappingName = "Durchschnitt"
        cs6.MappingName = "Einheit2"

        cs7.MappingName = "Maximum"
        cs8.MappingName = "Einheit3"



        cs2.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs3.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs4.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs5.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs6.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs7.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs8.Alignment = System.Windows.Forms.HorizontalAlignment.Center

        ' The label is 210 pixels wide, each value 160 and each unit 75, giving 915 pixels in
        ' total.
        cs2.Width = 210
        cs3.Width = 160
        cs4.Width = 75
        cs5.Width = 160
        cs6.Width = 75
        cs7.Width = 160
        cs8.Width = 75



        cs2.NullText = ""
        cs3.NullText = ""
        cs4.NullText = ""
        cs5.NullText = ""
        cs6.NullText = ""
        cs7.NullText = ""
        cs8.NullText = ""


        ' All three unit columns use resource 354, so they show the same caption and are told
        ' apart only by position.
        cs2.HeaderText = res.Read_ResX(language, 281)
        cs3.HeaderText = res.Read_ResX(language, 282)
        cs4.HeaderText = res.Read_ResX(language, 354)
        cs5.HeaderText = res.Read_ResX(language, 283)
        cs6.HeaderText = res.Read_ResX(language, 354)
        cs7.HeaderText = res.Read_ResX(language, 284)
        cs8.HeaderText = res.Read_ResX(language, 354)

        ts1.GridColumnStyles.Add(cs2)
        ts1.GridColumnStyles.Add(cs3)
        ts1.GridColumnStyles.Add(cs4)
        ts1.GridColumnStyles.Add(cs5)
        ts1.GridColumnStyles.Add(cs6)
        ts1.GridColumnStyles.Add(cs7)
        ts1.GridColumnStyles.Add(cs8)

        ts1.ReadOnly = True
        ts1.RowHeadersVisible = True
        ts1.AllowSorting = False

        ' Clearing before adding replaces any style set by an earlier call.
        dgResultAllTable.TableStyles.Clear() ' Mono nimmt keinen zweiten TableStyle gleichen MappingNames an
        dgResultAllTable.TableStyles.Add(ts1)
        ' Add the DataGridTableStyle instances to 
        ' the GridTableStylesCollection of the DataGrid. 
        dgResultAllTable.Enabled = True
    End Sub

    ''' <summary>
    ''' Gives dgResultPartTable the same seven-column layout as the overall result grid. It also
    ''' turns off navigation and sorting on the grid itself.
    ''' </summary>
    Private Sub addcustomresulttable()
        ' Create a DataGridTableStyle.
        Dim ts1 As New DataGridTableStyle


        ts1.AlternatingBackColor = Color.LightCyan


        ' In Visual Basic, As New with several names creates a separate DataGridTextBoxColumn for
        ' each variable, so cs2, cs3 and cs4 are distinct objects.
        Dim cs2, cs3, cs4 As New DataGridTextBoxColumn()

        Dim cs5, cs6, cs7, cs8 As New DataGridTextBoxColumn()


        cs2.MappingName = "Bezeichnung"
        cs3.MappingName = "Gesamt"
        cs4.MappingName = "Einheit1"


        cs5.MappingName = "Durchschnitt"
        cs6.MappingName = "Einheit2"

        cs7.MappingName = "Maximum"
        cs8.MappingName = "Einheit3"



        cs2.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs3.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs4.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs5.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs6.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs7.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        cs8.Alignment = System.Windows.Forms.HorizontalAlignment.Center

        cs2.Width = 210
        cs3.Width = 160
        cs4.Width = 75
        cs5.Width = 160
        cs6.Width = 75
        cs7.Width = 160
        cs8.Width = 75



        cs2.NullText = ""
        cs3.NullText = ""
        cs4.NullText = ""
        cs5.NullText = ""
        cs6.NullText = ""
        cs7.NullText = ""
        cs8.NullText = ""


        ' These use the same resource numbers as the overall result grid, so both grids show
        ' identical captions.
        cs2.HeaderText = res.Read_ResX(language, 281)
        cs3.HeaderText = res.Read_ResX(language, 282)
        cs4.HeaderText = res.Read_ResX(language, 354)
        cs5.HeaderText = res.Read_ResX(language, 283)
        cs6.HeaderText = res.Read_ResX(language, 354)
        cs7.HeaderText = res.Read_ResX(language, 284)
        cs8.HeaderText = res.Read_ResX(language, 354)

        ts1.GridColumnStyles.Add(cs2)
        ts1.GridColumnStyles.Add(cs3)
        ts1.GridColumnStyles.Add(cs4)
        ts1.GridColumnStyles.Add(cs5)
        ts1.GridColumnStyles.Add(cs6)
        ts1.GridColumnStyles.Add(cs7)
        ts1.GridColumnStyles.Add(cs8)

        ts1.ReadOnly = True
        ts1.RowHeadersVisible = True
        ts1.AllowSorting = False

        dgResultPartTable.TableStyles.Clear() ' Mono nimmt keinen zweiten TableStyle gleichen MappingNames an
        dgResultPartTable.TableStyles.Add(ts1)
        ' Add the DataGridTableStyle instances to 
        ' the GridTableStylesCollection of the DataGrid. 
        dgResultPartTable.AllowNavigation = False
        dgResultPartTable.Enabled = True
        ' Sorting is turned off on the grid as well as in the style. AllowNavigation False above
        ' stops the grid from offering links to child tables.
        dgResultPartTable.AllowSorting = False
    End Sub

    ''' <summary>
    ''' Lays out the project data grid as two 275-pixel columns: a left-aligned label and a
    ''' right-aligned value.
    ''' </summary>
    Sub anpassenPrjErgebnisse()
        ' Create a DataGridTableStyle.
        Dim ts1 As New DataGridTableStyle
        ts1.AlternatingBackColor = Color.LightCyan

        Dim cs13, cs14 As New DataGridTextBoxColumn()


        cs13.MappingName = "Bezeichnung"

        cs14.MappingName = "Value"

        ' Right-aligning Value lines numbers up at their last digit, while the labels read from
        ' the left edge.
        cs13.Alignment = System.Windows.Forms.HorizontalAlignment.Left

        cs14.Alignment = System.Windows.Forms.HorizontalAlignment.Right


        cs13.Width = 275
        cs14.Width = 275


        cs13.NullText = ""
        cs14.NullText = ""

        ' These captions are literal text and stay the same whatever language is selected.
        cs13.HeaderText = "Bezeichnung"
        cs14.HeaderText = "Value"

        ts1.GridColumnStyles.Add(cs13)
        ts1.GridColumnStyles.Add(cs14)

        ts1.ReadOnly = True
        ts1.RowHeadersVisible = True
        ts1.AllowSorting = False


        ' Add the DataGridTableStyle instances to 

        ' the GridTableStylesCollection of the DataGrid. 
        dgprojDaten.TableStyles.Add(ts1)
        ' Unlike the other methods, the style was appended without clearing
        ' dgprojDaten.TableStyles, so styles from earlier calls remain in the collection.
        dgprojDaten.AllowNavigation = False
        dgprojDaten.Enabled = True
        dgprojDaten.AllowSorting = False
    End Sub
End Class
