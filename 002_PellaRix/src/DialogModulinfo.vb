' Shows a dialog with a fixed comparison grid of text properties across the columns Mono, Poly and
' Amorph. On load the table is built, filled with two hard-coded rows and then bound to the grid.
' OK and Cancel only set DialogResult and close.
Option Strict On
Option Explicit On

Imports System.Data


Public Class DialogModulinfo

    Dim dtinfo As DataTable


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Dialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This must run before NewRow, because dtinfo stays Nothing until dterstellen assigns it.
        dterstellen()
        Dim r1 As DataRow = dtinfo.NewRow()
        r1("Eigenschaft") = "Temperaturkoeffizient"
        r1("Mono") = "15%"
        r1("Poly") = "11%"
        r1("Amorph") = "6%"
        dtinfo.Rows.Add(r1)

        Dim r2 As DataRow = dtinfo.NewRow()
        r2("Eigenschaft") = "Wirkungsgrad"
        r2("Mono") = "15%"
        r2("Poly") = "11%"
        r2("Amorph") = "6%"
        dtinfo.Rows.Add(r2)

        dgvModulunkownInfo.DataSource = dtinfo

    End Sub

    ''' <summary>
    ''' Each call replaces dtinfo, so earlier rows are dropped. The column names here must match the
    ''' keys that Load writes into.
    ''' </summary>
    Public Sub dterstellen()

        dtinfo = New DataTable

        Dim c1 As New DataColumn("Eigenschaft", GetType(String))
        Dim c2 As New DataColumn("Mono", GetType(String))
        Dim c3 As New DataColumn("Poly", GetType(String))
        Dim c4 As New DataColumn("Amorph", GetType(String))

        dtinfo.Columns.Add(c1)
        dtinfo.Columns.Add(c2)
        dtinfo.Columns.Add(c3)
        dtinfo.Columns.Add(c4)

    End Sub

End Class
