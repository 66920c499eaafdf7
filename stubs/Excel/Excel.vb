' Stand-in for Microsoft Excel, which cannot be had here. It holds only what PellaRix calls through
' CreateObject("Excel.Application"): Workbooks.Add, Worksheets(1).Range("A1").Select, Paste, SaveAs
' and Quit. Paste takes the clipboard's tab-separated text into the sheet at the selected cell;
' SaveAs writes the sheet to the named file as tab-separated text.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<ProgId("Excel.Application")>
Public Class Application
    Private ReadOnly mappen As New Workbooks()

    Public ReadOnly Property Workbooks() As Workbooks
        Get
            Return mappen
        End Get
    End Property

    Public Sub Quit()
        mappen.Liste.Clear()
    End Sub
End Class

Public Class Workbooks
    Friend ReadOnly Liste As New List(Of Workbook)

    Public Function Add() As Workbook
        Dim mappe As New Workbook("Mappe" & (Liste.Count + 1))
        Liste.Add(mappe)
        Return mappe
    End Function
End Class

Public Class Workbook
    Private ReadOnly blatt As New Worksheet()
    Private ReadOnly standardName As String

    Friend Sub New(ByVal name As String)
        standardName = name
    End Sub

    Public Function Worksheets(ByVal index As Integer) As Worksheet
        If index <> 1 Then Throw New ArgumentOutOfRangeException("index")
        Return blatt
    End Function

    ''' <summary>
    ''' Writes the sheet as tab-separated text; without a name to the workbook's own name in the
    ''' current folder, as Excel does.
    ''' </summary>
    Public Sub SaveAs(Optional ByVal filename As Object = Nothing)
        Dim ziel As String = If(filename Is Nothing, standardName & ".xls", CStr(filename))
        Using sw As New StreamWriter(ziel, False)
            For Each zeile As List(Of String) In blatt.Zeilen
                sw.WriteLine(String.Join(vbTab, zeile))
            Next
        End Using
    End Sub
End Class

Public Class Worksheet
    Friend ReadOnly Zeilen As New List(Of List(Of String))
    Private auswahlZeile As Integer
    Private auswahlSpalte As Integer

    Public Function Range(ByVal zelle As String) As Range
        Return New Range(Me, zelle)
    End Function

    Friend Sub Auswaehlen(ByVal zeile As Integer, ByVal spalte As Integer)
        auswahlZeile = zeile
        auswahlSpalte = spalte
    End Sub

    ''' <summary>
    ''' Puts the clipboard's text into the sheet from the selected cell on: one row a line, one
    ''' cell a tab-separated field.
    ''' </summary>
    Public Sub Paste(Optional ByVal destination As Object = Nothing)
        Dim text As String = Clipboard.GetText()
        If text Is Nothing OrElse text = "" Then Return
        Dim textzeilen() As String = text.Replace(vbCrLf, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
        For i As Integer = 0 To textzeilen.Length - 1
            Dim z As Integer = auswahlZeile + i
            While Zeilen.Count <= z
                Zeilen.Add(New List(Of String))
            End While
            Dim felder() As String = textzeilen(i).Split(ChrW(9))
            For j As Integer = 0 To felder.Length - 1
                Dim s As Integer = auswahlSpalte + j
                While Zeilen(z).Count <= s
                    Zeilen(z).Add("")
                End While
                Zeilen(z)(s) = felder(j)
            Next
        Next
    End Sub
End Class

Public Class Range
    Private ReadOnly blatt As Worksheet
    Private ReadOnly zeile As Integer
    Private ReadOnly spalte As Integer

    Friend Sub New(ByVal blatt As Worksheet, ByVal zelle As String)
        Me.blatt = blatt
        Dim i As Integer = 0
        Dim s As Integer = 0
        While i < zelle.Length AndAlso Char.IsLetter(zelle(i))
            s = s * 26 + (AscW(Char.ToUpperInvariant(zelle(i))) - AscW("A"c) + 1)
            i += 1
        End While
        spalte = s - 1
        zeile = CInt(zelle.Substring(i)) - 1
    End Sub

    Public Sub [Select]()
        blatt.Auswaehlen(zeile, spalte)
    End Sub
End Class
