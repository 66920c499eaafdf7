Imports Microsoft.Win32

Public Class ZeitregistrierungTests
    Private Const Schluessel As String = "Software\PellaRix2"

    Private Shared Function Hauptfenster() As frmPellaRix
        Testumgebung.Starten()
        Return New frmPellaRix()
    End Function

    Private Shared Sub UhrsatzSchreiben(ByVal name As String, ByVal zeit As DateTime)
        Dim oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(Schluessel)
        oKey.SetValue(name, zeit.Ticks.ToString(Globalization.CultureInfo.InvariantCulture))
        oKey.Close()
    End Sub

    Private Shared Sub UhrsatzLoeschen(ByVal name As String)
        Dim oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(Schluessel)
        oKey.DeleteValue(name, False)
        oKey.Close()
    End Sub

    <Fact>
    Public Sub ErsteBenutzungUndRichtigeUhrBestehen()
        Dim f As frmPellaRix = Hauptfenster()
        UhrsatzLoeschen("Uhr")
        Assert.True(f.ZeitPruefer2())
        Assert.True(f.ZeitPruefer2())
    End Sub

    <Fact>
    Public Sub ZurueckgestellteUhrFaelltDurch()
        Dim f As frmPellaRix = Hauptfenster()
        GetType(frmPellaRix).GetField("MacNo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, "120042")
        UhrsatzSchreiben("Uhr_120042", DateTime.UtcNow.AddDays(3))
        Try
            Assert.False(f.ZeitPruefer1(False))
        Finally
            UhrsatzLoeschen("Uhr_120042")
        End Try
    End Sub
End Class
