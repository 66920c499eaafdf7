' Downloads a file over FTP with TLS, saving it by default to MVDOWN.txt in the propfad folder,
' and compares a date read from that file. dateiöffnenUndPruefen reads only that default file, so
' dateidown must first have been called without a local name. Both methods return False on any
' failure instead of throwing.
Imports System.IO
Imports System.Net
Public Class ftpdown
    Public sr As StreamReader

    Function dateidown(ByVal DateinameFTP As String, Optional ByVal DateinamePC As String = "") As Boolean

        Try
            Dim Dateiname As String
            If DateinamePC.Length = 0 Then
                Dateiname = propfad + "\MVDOWN.txt"
            Else
                Dateiname = DateinamePC
            End If
            Dim request As FtpWebRequest = FtpWebRequest.Create("ftp://" + My.Settings.FtpServer + "/" + DateinameFTP)
            request.EnableSsl = True
            request.Credentials = New NetworkCredential("download@files.example", "<FTP_PASSWORD>")
            request.KeepAlive = False
            request.UseBinary = True
            request.Method = Net.WebRequestMethods.Ftp.DownloadFile
            Using response As FtpWebResponse = request.GetResponse()
                Using responseStream As Stream = response.GetResponseStream()
                    Using writer As New FileStream(Dateiname, FileMode.Create)
                        ' Copies in 2 KB chunks until Read returns 0. The last pass writes zero
                        ' bytes.
                        Dim buffer(2047) As [Byte]
                        Dim size As Integer = 0
                        Do
                            size = responseStream.Read(buffer, 0, buffer.Length)
                            writer.Write(buffer, 0, size)
                        Loop While size <> 0
                        responseStream.Close()
                        writer.Flush()
                        writer.Close()
                    End Using
                    responseStream.Close()
                End Using
            End Using
            Return True
        Catch ex As System.Exception
            Return False
        End Try

    End Function

    Function dateiöffnenUndPruefen(ByVal meineMVVersion As DateTime) As Boolean
        Try
            sr = New StreamReader(propfad + "\MVDOWN.txt")
            ' The first line is parsed with CDate under the current culture. A missing, empty or
            ' non-date line throws and yields False.
            Dim Version As Date = CDate(sr.ReadLine)
            ' True only when the file's date is strictly later; equal dates give False.
            If meineMVVersion < Version Then
                Return True
            Else
                Return False
            End If

        Catch ex As System.Exception
            Return False
        Finally
            ' sr is a field, so it keeps the closed reader after the call.
            If sr IsNot Nothing Then sr.Close()
        End Try
    End Function

End Class
