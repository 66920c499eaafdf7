' Maps a two-letter language code to a per-culture .resx file in the ressourcen folder under
' propfad. Read_ResX opens that file, looks for the entry whose numeric key equals the requested
' integer, and returns its text. Make_ResX resolves the same code to its file path and opens a
' ResXResourceWriter on it. Both methods build the same five paths from the same code set: "de",
' "gb", "es", "fr" and "it".
Imports System.Resources
Imports System.Collections


Namespace Quateto

Public Class StringRes

    Private Const RES_Folder = "ressourcen\"

    Public Function Read_ResX(ByVal language As String, ByVal key As Integer) As String

        Dim de_file = propfad & "\ressourcen\language" & ".de-DE.resx"
        Dim fr_file = propfad & "\ressourcen\language" & ".fr-FR.resx"
        Dim es_file = propfad & "\ressourcen\language" & ".es-ES.resx"
        Dim it_file = propfad & "\ressourcen\language" & ".it-IT.resx"
        Dim en_file = propfad & "\ressourcen\language" & ".en-GB.resx"
        Dim reader As ResXResourceReader

        ' Only these five codes open a reader, and "gb" selects the en-GB file.
        Select Case (language)
            Case "de"
                reader = New ResXResourceReader(de_file)
            Case "gb"
                reader = New ResXResourceReader(en_file)
            Case "es"
                reader = New ResXResourceReader(es_file)
            Case "fr"
                reader = New ResXResourceReader(fr_file)
            Case "it"
                reader = New ResXResourceReader(it_file)
        End Select

            Dim d As IDictionaryEnumerator
            Dim de As DictionaryEntry
            d = reader.GetEnumerator

            ' Entries are visited in file order, so the first matching key wins. Each key's text
            ' goes through CDbl: a key of "12" matches 12, and a key that is not numeric raises
            ' InvalidCastException.
            For Each de In reader
                If CDbl(de.Key.ToString) = key Then
                    Dim value As String = de.Value.ToString
                    ' The reader is closed before the early return, so the file is released on the
                    ' match path as well.
                    reader.Close()
                    Return value
                End If
            Next
            ' When no key matches, control falls through to the end of the function, which returns
            ' Nothing.
            reader.Close()

    End Function

    Public Sub Make_ResX(ByVal language As String)
        Dim mylanguage As String
        Dim de_file = propfad & "\ressourcen\language" & ".de-DE.resx"
        Dim fr_file = propfad & "\ressourcen\language" & ".fr-FR.resx"
        Dim es_file = propfad & "\ressourcen\language" & ".es-ES.resx"
        Dim it_file = propfad & "\ressourcen\language" & ".it-IT.resx"
        Dim en_file = propfad & "\ressourcen\language" & ".en-GB.resx"
        Dim filename As String
        Dim writer As ResXResourceWriter

        Select Case (language)
            Case "de"
                mylanguage = "Deutsch"
                filename = de_file
            Case "gb"
                mylanguage = "English"
                filename = en_file
            Case "es"
                mylanguage = "Espaniol"
                filename = es_file
            Case "fr"
                mylanguage = "French"
                filename = fr_file
            Case "it"
                mylanguage = "Italia"
                filename = it_file
        End Select

        writer = New ResXResourceWriter(filename)
    End Sub

End Class

End Namespace
