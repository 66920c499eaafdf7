Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
''' <summary>
''' Each of the three crypto functions replaces mCSP with a new DES provider before use, so no key,
''' IV or state carries over from one call to the next.
''' </summary>
Public Class Reg_frm
    Private mCSP As SymmetricAlgorithm

    ' language ist die globale Sprache des Programms (Module1), kein eigenes Feld
    Public strCBOLANG As String
    ''' <summary>
    ''' res supplies every localized caption and message through Read_ResX(language, id), so the
    ''' texts follow whatever language value is current when a message is shown.
    ''' </summary>
    Private res As New Quateto.StringRes, currCult As System.Globalization.CultureInfo, myCulture As System.Globalization.CultureInfo = currCult

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Cancelling shows message 307, empties the box and only hides the form, so the same instance
    ''' can be shown again with a blank entry.
    ''' </summary>
    Private Sub btnRegCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegCancel.Click
        MessageBox.Show(res.Read_ResX(language, 307), res.Read_ResX(language, 303), MessageBoxButtons.OK, MessageBoxIcon.Error)
        RegBox.Clear()
        RegBox.Focus()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Only a non-empty entry of exactly 12 characters reaches decryption. An empty box shows 314
    ''' and keeps its focus, while an 11- or 13-character entry shows 315 and is cleared.
    ''' </summary>
    Private Sub btnRegOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegOk.Click
        If RegBox.Text = "" Then
            MessageBox.Show(res.Read_ResX(language, 314), res.Read_ResX(language, 313), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            RegBox.Focus()
        Else
            If RegBox.Text.Length = 12 Then
                Codesetzer()
            Else
                MessageBox.Show(res.Read_ResX(language, 315), res.Read_ResX(language, 313), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                RegBox.Clear()
                RegBox.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The entered 12-character code is written to the registry as data, under a value named after
    ''' its decrypted text. Entering the same code again therefore overwrites one value instead of
    ''' adding a second.
    ''' </summary>
    Private Sub Codesetzer()
        Dim regcode As String
        Dim tmp As String
        tmp = RegBox.Text

        regcode = Me.DecryptString(tmp)

        Dim oWriter As StreamWriter
        ' A decrypted length of 3, 5 or 6 is accepted. If decryption fails, the fallback text from
        ' DecryptString is measured by this same check.
        If regcode.Length = 6 Or regcode.Length = 3 Or regcode.Length = 5 Then
            ' The key must exist before SaveValue runs, because SaveValue only opens the key and
            ' never creates it.
            Me.CreateKey("Software\PellaRix2\Values")
            Me.SaveValue("Software\PellaRix2\Values", regcode, tmp)

            MessageBox.Show(res.Read_ResX(language, 309) & " " & regcode & " " & res.Read_ResX(language, 310) & vbLf & res.Read_ResX(language, 311), res.Read_ResX(language, 303), MessageBoxButtons.OK, MessageBoxIcon.Information)
            RegBox.Clear()
            RegBox.Focus()
            Me.Hide()

        Else
            MessageBox.Show(res.Read_ResX(language, 312), res.Read_ResX(language, 313), MessageBoxButtons.OK, MessageBoxIcon.Error)
            RegBox.Clear()
            RegBox.Focus()

        End If
    End Sub


    ''' <summary>
    ''' The UTF-8 bytes of the input are DES-encrypted and the result is Base64-encoded. The key is
    ''' the ASCII form of P2STr(eins) and the IV is the ASCII form of zwo used directly. Any
    ''' exception is swallowed.
    ''' </summary>
    Private Function EncryptString(ByVal Value As String) As String
        mCSP = New DESCryptoServiceProvider()
        Try

            Dim mCryptTransform As ICryptoTransform
            mCryptTransform = mCSP.CreateEncryptor(System.Text.Encoding.ASCII.GetBytes(P2STr(My.Settings.eins)), System.Text.Encoding.ASCII.GetBytes(My.Settings.zwo))

            Dim mEncrypt() As Byte = System.Text.Encoding.UTF8.GetBytes(Value)

            Dim memStream As New MemoryStream
            Dim crptStream As New CryptoStream(memStream, mCryptTransform, CryptoStreamMode.Write)
            crptStream.Write(mEncrypt, 0, mEncrypt.Length)
            crptStream.FlushFinalBlock()
            crptStream.Close()
            Return System.Convert.ToBase64String(memStream.ToArray)
        Catch
        End Try

    End Function

    ''' <summary>
    ''' This matches EncryptString, except the input is encoded as ASCII, so characters outside
    ''' ASCII become '?' before encryption.
    ''' </summary>
    Private Function EncryptoString(ByVal Value As String) As String
        mCSP = New DESCryptoServiceProvider()
        Try
            Dim mCryptTransform As ICryptoTransform
            mCryptTransform = mCSP.CreateEncryptor(System.Text.Encoding.ASCII.GetBytes(P2STr(My.Settings.eins)), System.Text.Encoding.ASCII.GetBytes(My.Settings.zwo))

            Dim mEncrypt() As Byte = System.Text.Encoding.ASCII.GetBytes(Value)

            Dim memStream As New MemoryStream
            Dim crptStream As New CryptoStream(memStream, mCryptTransform, CryptoStreamMode.Write)
            crptStream.Write(mEncrypt, 0, mEncrypt.Length)
            crptStream.FlushFinalBlock()
            crptStream.Close()
            Return System.Convert.ToBase64String(memStream.ToArray)
        Catch
        End Try

    End Function

    ''' <summary>
    ''' This reverses the encryption with an IV taken from P2STr(zwo) and returns resource text 557
    ''' on any exception. A 12-character code ending in one '=' decodes to 8 bytes, which is one DES
    ''' block and leaves at most 7 characters after PKCS7 padding is removed. Without padding it
    ''' decodes to 9 bytes, and with '==' to 7 bytes, and both fail as incomplete blocks.
    ''' </summary>
    Private Function DecryptString(ByVal Value As String) As String
        mCSP = New DESCryptoServiceProvider()
        Try
            Dim mCryptTransform As ICryptoTransform
            mCryptTransform = mCSP.CreateDecryptor(System.Text.Encoding.ASCII.GetBytes(P2STr(My.Settings.eins)), System.Text.Encoding.ASCII.GetBytes(P2STr(My.Settings.zwo)))

            Dim mDecrypt() As Byte = System.Convert.FromBase64String(Value)

            Dim memStream As New MemoryStream
            Dim crptStream As New CryptoStream(memStream, mCryptTransform, CryptoStreamMode.Write)
            crptStream.Write(mDecrypt, 0, mDecrypt.Length)
            crptStream.FlushFinalBlock()
            crptStream.Close()
            Return System.Text.Encoding.UTF8.GetString(memStream.ToArray)
        Catch
            Return res.Read_ResX(language, 557)
        End Try

    End Function

    ''' <summary>
    ''' The key is created under HKEY_CURRENT_USER only when IsKey reports it absent, and a failure
    ''' is shown as a message rather than thrown.
    ''' </summary>
    Sub CreateKey(ByVal sKey As String)
        Dim oReg As Microsoft.Win32.RegistryKey
        Dim oSubKey As Microsoft.Win32.RegistryKey
        oReg = Microsoft.Win32.Registry.CurrentUser
        If IsKey(sKey) Then
        Else
            Try
                oSubKey = oReg.CreateSubKey(sKey)
            Catch
                MessageBox.Show("Error at Key Registration, Error 183 ", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' OpenSubKey returns Nothing for a missing key, so the Close call throws and the result
    ''' becomes False. Because the key is opened for writing, an existing key that cannot be written
    ''' also yields False.
    ''' </summary>
    Function IsKey(ByVal sKey As String) As Boolean
        Dim oReg As Microsoft.Win32.RegistryKey
        Dim oSubKey As Microsoft.Win32.RegistryKey
        oReg = Microsoft.Win32.Registry.CurrentUser
        Try
            oSubKey = oReg.OpenSubKey(sKey, True)
            oSubKey.Close()
            IsKey = True
        Catch
            IsKey = False
        End Try
    End Function

    ''' <summary>
    ''' Any failure, including a missing key, shows the 220 message instead of propagating.
    ''' </summary>
    Sub SaveValue(ByVal sKey As String, ByVal sEntry As String, ByVal sValue As String)
        Dim oReg As Microsoft.Win32.RegistryKey
        Dim oSubKey As Microsoft.Win32.RegistryKey
        oReg = Microsoft.Win32.Registry.CurrentUser
        Try
            oSubKey = oReg.OpenSubKey(sKey, True)
            oSubKey.SetValue(sEntry, sValue)
            oSubKey.Close()
        Catch
            MessageBox.Show("Error at Key Registration, Error 220 ", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Closing the window is handled like Cancel, with the same message and clearing of the box.
    ''' </summary>
    Private Sub Reg_frm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MessageBox.Show(res.Read_ResX(language, 307), res.Read_ResX(language, 303), MessageBoxButtons.OK, MessageBoxIcon.Error)
        RegBox.Clear()
        RegBox.Focus()
        Me.Hide()
    End Sub

    Private Sub Reg_frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
