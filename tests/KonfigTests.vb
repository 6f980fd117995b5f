''' <summary>The configuration window's jobs (frmConfig).</summary>
Public Class KonfigTests
    <Fact>
    Public Sub Desktoplinks_zwei_Links_auf_dem_Desktop()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Desktop")
                            Dim strDesktop = My.Computer.FileSystem.SpecialDirectories.Desktop
                            File.Delete(Path.Combine(strDesktop, gstrAddOnName & ".lnk"))
                            gblnAddOnUpDate01BereitsInstalliert = True
                            Formen.frmConfig.Show()
                            Formen.frmConfig.cmdLnkDesk.PerformClick()
                            Dim strLink = File.ReadAllText(Path.Combine(strDesktop, gstrAddOnName & ".lnk"))
                            Assert.Contains(Echt(gstrAddOnPath & "EvroTo.exe"), strLink)
                            Assert.True(File.Exists(Path.Combine(strDesktop, "Manual Usedom in den 1920ern UpDate01.lnk")))
                        End Sub)
    End Sub
End Class
