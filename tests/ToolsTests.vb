''' <summary>
''' All tests that set shared fields of Tools stand here, so they never run at the same time.
''' </summary>
Public Class ToolsTests
    <Fact>
    Public Sub GetAuftragspfadReadsPeldavelXml()
        ' Points the shared roaming folder at a fresh temp folder that does not exist yet, so no
        ' real settings are read; Finally restores the old value.
        Dim alt As String = Tools.PATH_Roaming_PeldaVel
        Tools.PATH_Roaming_PeldaVel = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim xml As String = Path.Combine(Tools.PATH_Roaming_PeldaVel, "peldavel.xml")
        Try
            ' With neither folder nor file present, GetAuftragspfad returns the empty string
            ' instead of failing.
            Assert.Equal("", Tools.GetAuftragspfad())
            Directory.CreateDirectory(Tools.PATH_Roaming_PeldaVel)
            File.WriteAllText(xml, "<Einstellungen><Pfad_Auftrag>/daten/auftrag</Pfad_Auftrag></Einstellungen>")
            Assert.Equal("/daten/auftrag", Tools.GetAuftragspfad())
            ' A file without a Pfad_Auftrag element also yields the empty string.
            File.WriteAllText(xml, "<Einstellungen><Pfad_Sonst>/daten</Pfad_Sonst></Einstellungen>")
            Assert.Equal("", Tools.GetAuftragspfad())
        Finally
            If Directory.Exists(Tools.PATH_Roaming_PeldaVel) Then Directory.Delete(Tools.PATH_Roaming_PeldaVel, True)
            Tools.PATH_Roaming_PeldaVel = alt
        End Try
    End Sub

    <Fact>
    Public Sub PathExistsTimeOutTellsExistingFromMissing()
        Assert.True(Tools.PathExistsTimeOut(Path.GetTempPath()))
        ' A random file name under the temp folder gives a path that does not exist.
        Assert.False(Tools.PathExistsTimeOut(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())))
    End Sub

    <Fact>
    Public Sub SetProxyServerOnlyWithProxyUseReady()
        ' Saves the three shared proxy settings in one Object array so Finally can restore them
        ' for later tests.
        Dim alt = {Tools.ProxyUseReady, Tools.ProxyUser, Tools.ProxyPassword}
        Try
            Tools.ProxyUser = "benutzer"
            Tools.ProxyPassword = "geheim"
            Dim proxy As IWebProxy = New WebProxy()
            Dim standard As Boolean = True
            ' Before ProxyUseReady is set, SetProxyServer leaves the flag True and sets no
            ' credentials, even though user and password are given.
            Tools.SetProxyServer(proxy, standard)
            Assert.True(standard)
            Assert.Null(proxy.Credentials)
            Tools.ProxyUseReady = True
            Tools.SetProxyServer(proxy, standard)
            ' Once ProxyUseReady is True, the flag is cleared and the proxy gets a
            ' NetworkCredential built from ProxyUser and ProxyPassword.
            Assert.False(standard)
            Dim cred As NetworkCredential = proxy.Credentials
            Assert.Equal("benutzer", cred.UserName)
            Assert.Equal("geheim", cred.Password)
        Finally
            Tools.ProxyUseReady = alt(0)
            Tools.ProxyUser = alt(1)
            Tools.ProxyPassword = alt(2)
        End Try
    End Sub

    <Fact>
    Public Sub InstallPathsStandUnderProgramFolder()
        ' The expected folder is PeldaVel under Program Files (x86) on a 64-bit system, otherwise
        ' under Program Files.
        Dim pv As String = Path.Combine(Environment.GetFolderPath(If(Environment.Is64BitOperatingSystem,
            Environment.SpecialFolder.ProgramFilesX86, Environment.SpecialFolder.ProgramFiles)), "PeldaVel")
        Dim upd As String = Path.Combine(pv, "Update")
        Assert.Equal(pv, Tools.PATH_Program_PeldaVel())
        Assert.Equal(upd, Tools.PATH_Update())
        Assert.Equal(Path.Combine(pv, "Snapshots"), Tools.PATH_Snapshots())
        ' Update.zip and the new .inf files sit in the Update subfolder, while the old Update.inf
        ' sits in the program folder itself.
        Assert.Equal(Path.Combine(upd, "Update.zip"), Tools.FILE_UpdateZip())
        Assert.Equal(Path.Combine(pv, "Update.inf"), Tools.FILE_OldUpdateInf())
        Assert.Equal(Path.Combine(upd, "Update.inf"), Tools.FILE_NewUpdateInf())
        Assert.Equal(Path.Combine(upd, "Setup.inf"), Tools.FILE_NewSetupInf())
        Assert.Equal(Path.Combine(pv, "peldavellibrary.dll"), Tools.FILE_PeldaVelLibrary())
        Assert.Equal(Path.Combine(pv, "peldavelmanager.exe"), Tools.FILE_PeldaVelManager())
        Assert.Equal(Path.Combine(pv, "UpdateError.rtf"), Tools.FILE_UpdateError())
    End Sub
End Class
