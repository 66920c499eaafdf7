''' <summary>
''' Shows the registration entries that Reg_frm stores as value names under
''' HKEY_CURRENT_USER\Software\PellaRix2\Values. On load it sets the global language from whichever
''' language menu item in frmPellaRix is checked, leaving it unchanged if none is, and takes the
''' window title from resource 349. regMS then appends each value name to lblmeltevo on a new line.
''' If the key cannot be opened, the label instead gets a fixed no-device message.
''' </summary>
Public Class regMeltevo

    Private Sub regMeltevo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If frmPellaRix.menOptSprEn.Checked = True Then
            language = "gb"
        ElseIf frmPellaRix.menOptSprDe.Checked = True Then
            language = "de"
        ElseIf frmPellaRix.menOptSprFr.Checked = True Then
            language = "fr"
        ElseIf frmPellaRix.menOptSprEs.Checked = True Then
            language = "es"
        ElseIf frmPellaRix.menOptSprIt.Checked = True Then
            language = "it"
        End If
        Me.Text = res.Read_ResX(language, 349)

        regMS()
    End Sub
    Sub regMS()

        Try
            Dim iCounter As Integer
            Dim sKeyPath As String, osubkey As Microsoft.Win32.RegistryKey, oCheckKey As Microsoft.Win32.RegistryKey
            sKeyPath = "Software\PellaRix2\Values"
            osubkey = Microsoft.Win32.Registry.CurrentUser

            oCheckKey = osubkey.OpenSubKey(sKeyPath, False)

            Dim sValues() As String = oCheckKey.GetValueNames

            oCheckKey.Close()

            For iCounter = 0 To sValues.Length - 1

                lblmeltevo.Text = lblmeltevo.Text & vbLf & sValues(iCounter)

            Next

        Catch ex As Exception
            lblmeltevo.Text = "No device found!"
        End Try
    End Sub
End Class
