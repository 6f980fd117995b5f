''' <summary>The configuration window's jobs (frmConfig) and the folder picker (frmFolder).</summary>
Public Class KonfigTests
    Private Const mstrQuelle As String = "Usedom_in_den_1920ern UpDate01\"

    ''' <summary>The configuration window as the main window's button opens it, shown for the test's clicks.</summary>
    Private Shared Function Konfiguration() As frmConfig
        gblnAddOnBereitsInstalliert = True
        Formen.frmConfig.Show()
        Application.DoEvents()
        Return Formen.frmConfig
    End Function

    Private Shared Function Programme() As String
        Return My.Computer.FileSystem.SpecialDirectories.Programs
    End Function

    <Fact>
    Public Sub Sprache_Englisch_fuer_beide_Fenster_und_Schliessen_gibt_das_Hauptfenster_frei()
        ' Runs on its own thread so the test gets fresh default forms. The answer for frmConfig is
        ' set up before the click that opens it.
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Sprache", "AddOnPath -> C:\Versuch\Sprache\AddOn\" & vbCrLf)
                            AddOnAnlegen()
                            subInstallationsStatusErmitteln()
                            Formen.frmHaupt.Show()
                            Dim strKnopf = ""
                            ' The answer switches to English, reads the close button's caption and
                            ' then closes the window. The caption is captured in strKnopf because
                            ' the form is disposed once it closes.
                            Antworte(Of frmConfig)(Sub(f)
                                                      Klick(f.optEnglisch)
                                                      strKnopf = f.cmdClose.Text
                                                      f.cmdClose.PerformClick()
                                                  End Sub)
                            ' The default instance is grabbed before the click so its disposal can
                            ' be checked afterwards. Once it is disposed, Formen.frmConfig would
                            ' hand out a new form.
                            Dim objKonfig = Formen.frmConfig
                            Formen.frmHaupt.cmdKonfig.PerformClick()
                            ' Both windows follow the language choice: the config button reads
                            ' Close and the main window's frame reads Options. Closing the config
                            ' window enables the main window again.
                            Assert.Equal("Close", strKnopf)
                            Assert.Equal("Options", Formen.frmHaupt.fraOptions.Text)
                            Assert.True(Formen.frmHaupt.Enabled)
                            Assert.True(objKonfig.IsDisposed)
                        End Sub)
    End Sub

    <Fact>
    Public Sub Desktop_und_Startmenu_Links()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Links")
                            ' With the update marked installed, the assertions below also expect a
                            ' manual shortcut named after the update.
                            gblnAddOnUpDate01BereitsInstalliert = True
                            Dim strDesktop = My.Computer.FileSystem.SpecialDirectories.Desktop
                            ' Old shortcuts are removed first, so the assertions prove the clicks
                            ' created them. File.Delete does nothing when the file is absent.
                            File.Delete(Path.Combine(strDesktop, gstrAddOnName & ".lnk"))
                            File.Delete(Path.Combine(Programme(), "EvroTo.lnk"))
                            Konfiguration().cmdLnkDesk.PerformClick()
                            Formen.frmConfig.cmdLnkProg.PerformClick()
                            ' The shortcut is read as plain text, not parsed. Its bytes must
                            ' contain the real path of EvroTo.exe under the add-on folder.
                            Assert.Contains(Echt(gstrAddOnPath & "EvroTo.exe"), File.ReadAllText(Path.Combine(strDesktop, gstrAddOnName & ".lnk")))
                            Assert.True(File.Exists(Path.Combine(strDesktop, "Manual Usedom in den 1920ern UpDate01.lnk")))
                            Assert.Contains(Echt(gstrAddOnPath & "EvroTo.exe"), File.ReadAllText(Path.Combine(Programme(), "EvroTo.lnk")))
                            Assert.True(File.Exists(Path.Combine(Programme(), "Manual Usedom in den 1920ern UpDate01.lnk")))
                        End Sub)
    End Sub

    <Fact>
    Public Sub Installation_kopiert_das_UpDate_verweigert_den_MSTS_Ordner()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Install")
                            ' English, so the expected manual is the _eng PDF and the refusal
                            ' message is in English.
                            gstrAddOnSprache = "EN"
                            Directory.CreateDirectory(Echt(gstrAddOnPath))
                            ' A folder holding train.exe stands for a simulator folder. Installing
                            ' into it must be refused.
                            gstrMSTSPath = NeuerOrdner("Install\MSTS")
                            Schreibe(gstrMSTSPath & "train.exe", "")
                            ' The source folder is removed in Finally even when an assertion
                            ' fails, so it cannot leak into later tests. The help test, for one,
                            ' needs it absent.
                            Try
                                ' Each source file holds its own relative path as text, so a
                                ' copied file's content shows which source it came from.
                                For Each strDatei In {"ROUTES\BStE\BStE.trk", "ROUTES\BStE\ACTIVITIES\a.act", "ROUTES\BStE\Manual\Manual_UpDate01_eng.pdf", "TRAINS\TRAINSET\BStE-BR74-8_Jm\lok.eng", "TRAINS\CONSISTS\a.con", "liesmich.txt"}
                                    Schreibe(mstrQuelle & strDatei, strDatei)
                                Next
                                Dim objKonfig = Konfiguration()
                                objKonfig.txtInstDirectory.Text = gstrMSTSPath
                                ' One OK acknowledges the refusal. liesmich.txt stays absent,
                                ' which shows nothing was copied.
                                Antworte("OK")
                                objKonfig.cmdInstalliere.PerformClick()
                                Assert.Equal({"Installation Directory wrong!"}, gstrGesehen)
                                Assert.False(File.Exists(Echt(gstrAddOnPath & "liesmich.txt")))

                                objKonfig.txtInstDirectory.Text = gstrAddOnPath
                                ' The second try targets the add-on folder. The answers are set up
                                ' in the order the install asks: Yes first, then No.
                                Antworte("Yes")
                                Antworte("No")
                                objKonfig.cmdInstalliere.PerformClick()
                                Assert.Equal("TRAINS\TRAINSET\BStE-BR74-8_Jm\lok.eng", File.ReadAllText(Echt(gstrAddOnPath & "TRAINS\TRAINSET\BStE-BR74-8_Jm\lok.eng")))
                                ' The English manual lands in the route folder under the
                                ' language-free name Manual_UpDate01.pdf.
                                Assert.Equal("ROUTES\BStE\Manual\Manual_UpDate01_eng.pdf", File.ReadAllText(Echt(gstrAddOnPath & "ROUTES\BStE\Manual_UpDate01.pdf")))
                                Assert.True(File.Exists(Echt(gstrAddOnPath & "EvroTo.exe")))
                                Assert.Contains("Installation for Open Rails successfully finished", File.ReadAllText(Echt(gstrAddOnPath & "LogInstUpDate01.txt")))
                                ' The install stores file counts in the settings file as name,
                                ' tab, "->", tab, value. For example, the one copied activity
                                ' gives ACTIVITIESFileAnzahl, tab, "->", tab, 1.
                                For Each strAnzahl In {"RootFileAnzahl" & vbTab & "->" & vbTab & "5", "ROUTESFileAnzahl" & vbTab & "->" & vbTab & "1", "ACTIVITIESFileAnzahl" & vbTab & "->" & vbTab & "1", "TRAINS_TRAINSETFileAnzahl" & vbTab & "->" & vbTab & "1"}
                                    Assert.Contains(strAnzahl, Einstellungen())
                                Next
                                Assert.True(File.Exists(Path.Combine(Programme(), "EvroTo.lnk")))
                                ' Uninstalling becomes available after a successful install.
                                Assert.True(objKonfig.cmdDeInstalliere.Enabled)

                                ' A reinstall whose log can't be written: the window is usable again.
                                File.Delete(Echt(gstrAddOnPath & "LogInstUpDate01.txt"))
                                ' A folder with the log's name makes writing the log fail, so this
                                ' reinstall meets an error partway through.
                                Directory.CreateDirectory(Echt(gstrAddOnPath & "LogInstUpDate01.txt"))
                                Antworte("Yes")
                                Antworte("No")
                                objKonfig.cmdInstalliere.PerformClick()
                                ' After the failure, the close button is enabled again and the
                                ' status label is empty, so the window can be used.
                                Assert.True(objKonfig.cmdClose.Enabled)
                                Assert.Equal("", objKonfig.lblAnzeige.Text)
                            Finally
                                ' Recursive delete of the whole source tree below gstrBasis.
                                Directory.Delete(Echt(mstrQuelle), True)
                            End Try
                        End Sub)
    End Sub

    <Fact>
    Public Sub Installation_ohne_UpDate_Ordner_zeigt_die_Hilfe()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Hilfe")
                            gstrAddOnSprache = "EN"
                            ' With no update source folder, the install opens frmInstallHelp
                            ' instead. The answer presses its OK.
                            Antworte(Of frmInstallHelp)(Sub(f) f.cmdOK.PerformClick())
                            Konfiguration().cmdInstalliere.PerformClick()
                            ' Exactly one message was shown: the help title, which quotes the
                            ' add-on name.
                            Assert.Equal({"Help for installation of ""Usedom in den 1920ern UpDate01"""}, gstrGesehen)
                        End Sub)
    End Sub

    ''' <summary>An installed add-on whose stored counts match it: 2 root folders, 1 route, 1 activity, 1 trainset, 1 consist.</summary>
    Friend Shared Sub UnveraendertesAddOn(strName As String)
        ' The stored counts are written with single spaces around "->". The files created next,
        ' with the .trk and trainset folder from AddOnAnlegen, are meant to match them, so the
        ' check before uninstalling finds nothing changed.
        HinterDerPruefung(strName, "AddOnPath -> C:\Versuch\" & strName & "\AddOn\" & vbCrLf & "RootFileAnzahl -> 2" & vbCrLf & "ROUTESFileAnzahl -> 1" & vbCrLf &
                          "ACTIVITIESFileAnzahl -> 1" & vbCrLf & "TRAINS_TRAINSETFileAnzahl -> 1" & vbCrLf & "TRAINS_CONSISTSFileAnzahl -> 1" & vbCrLf)
        AddOnAnlegen()
        Schreibe(gstrAddOnPath & "ROUTES\BStE\ACTIVITIES\a.act", "")
        Schreibe(gstrAddOnPath & "TRAINS\CONSISTS\a.con", "")
        ' Called last, after the files and settings exist, so the state it determines reflects
        ' them.
        subInstallationsStatusErmitteln()
    End Sub

    <Fact>
    Public Sub Pruefung_vor_dem_Deinstallieren_Sperre_Warnung_milde_Frage_nichts()
        AufEigenemFaden(Sub()
                            UnveraendertesAddOn("Pruefung")
                            Dim objKonfig = Konfiguration()
                            ' For the unchanged add-on, the check returns an empty string and asks
                            ' nothing.
                            Assert.Equal("", objKonfig.fncCheckIfAddOnPathIsMSTSPath())
                            Assert.Empty(gstrGesehen)

                            ' A second activity makes the activity count differ from the stored 1.
                            Schreibe(gstrAddOnPath & "ROUTES\BStE\ACTIVITIES\b.act", "")
                            Antworte("No")
                            ' Answering No returns the reason line, ending in a carriage return.
                            ' Answering Yes returns an empty string, letting the uninstall go
                            ' ahead.
                            Assert.Equal("-Anzahl der Activities ist geändert" & vbCr, objKonfig.fncCheckIfAddOnPathIsMSTSPath())
                            Antworte("Yes")
                            Assert.Equal("", objKonfig.fncCheckIfAddOnPathIsMSTSPath())

                            ' A TUTORIAL ROUTE folder also triggers a question. Yes passes the
                            ' check, while No returns a reason naming the folder.
                            Directory.CreateDirectory(Echt(gstrAddOnPath & "ROUTES\TUTORIAL ROUTE"))
                            Antworte("Yes")
                            Assert.Equal("", objKonfig.fncCheckIfAddOnPathIsMSTSPath())
                            Antworte("No")
                            Assert.Contains("-TUTORIAL ROUTE gefunden", objKonfig.fncCheckIfAddOnPathIsMSTSPath())

                            ' With train.exe present, only an OK is asked. The reason is returned,
                            ' and the last message says uninstalling isn't possible.
                            Schreibe(gstrAddOnPath & "train.exe", "")
                            Antworte("OK")
                            Assert.Contains("-""train.exe"" gefunden", objKonfig.fncCheckIfAddOnPathIsMSTSPath())
                            Assert.Equal("Deinstallation nicht möglich!", gstrGesehen.Last())
                        End Sub)
    End Sub

    <Fact>
    Public Sub Deinstallation_verweigert_einen_MSTS_Ordner_und_entfernt_ein_unveraendertes_AddOn()
        AufEigenemFaden(Sub()
                            UnveraendertesAddOn("MSTSOrdner")
                            ' train.exe in the add-on folder makes the uninstall refuse. The Yes
                            ' confirms the uninstall, and the OK acknowledges the block.
                            Schreibe(gstrAddOnPath & "train.exe", "")
                            Antworte("Yes")
                            Antworte("OK")
                            Dim objKonfig = Konfiguration()
                            objKonfig.cmdDeInstalliere.Visible = True   'the designer hides it
                            objKonfig.cmdDeInstalliere.PerformClick()
                            Assert.Contains("Deinstallation nicht möglich, weil:", objKonfig.txtAusgabe.Text)
                            ' The route file still exists, which proves nothing was deleted.
                            Assert.True(File.Exists(Echt(gstrAddOnPath & "ROUTES\BStE\BStE.trk")))

                            ' A check that fails with an error refuses as well.
                            File.Delete(Echt(gstrAddOnPath & "train.exe"))
                            ' This stored count is too large for a 32-bit Integer, whose maximum
                            ' is 2,147,483,647. The check fails with an error whose text must
                            ' contain "overflow", and the add-on stays in place.
                            gstrRegRootFileAnzahl = "3000000000"
                            Antworte("Yes")
                            objKonfig.cmdDeInstalliere.PerformClick()
                            Assert.Contains("overflow", objKonfig.txtAusgabe.Text)
                            Assert.True(File.Exists(Echt(gstrAddOnPath & "ROUTES\BStE\BStE.trk")))
                        End Sub)
        ' A successful uninstall reaches End, which would stop the test runner, so it runs in a
        ' child process. Exit code 0 and the printed farewell dialog show it finished, and the
        ' add-on folder and settings file must be gone.
        Dim objKind = ImKind("Deinstallation")
        Assert.Equal(0, objKind.Code)
        Assert.Contains("Dialog: Dieser Zug ist abgefahren!", objKind.Ausgabe)
        Assert.False(Directory.Exists(Echt("C:\Versuch\Deinstallation\AddOn")))
        Assert.False(File.Exists(Echt("C:\Versuch\Deinstallation\Stick\Daten\BStE.ini")))
    End Sub

    <Fact>
    Public Sub Installationsordner_suchen_und_Standard_nach_Ja()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Suchen")
                            Dim strOrdner = NeuerOrdner("Suchen\Neu")
                            Dim objKonfig = Konfiguration()
                            ' The folder picker's answer selects strOrdner and confirms it with
                            ' OK.
                            Antworte(Of frmFolder)(Sub(f)
                                                      f.Dir1.Path = strOrdner
                                                      f.cmdOK.PerformClick()
                                                  End Sub)
                            objKonfig.cmdSuchen.Visible = True          'the designer hides it
                            objKonfig.cmdDefaultFolder.Visible = True
                            ' Searching puts the picked folder into the install path box.
                            objKonfig.cmdSuchen.PerformClick()
                            Assert.Equal(strOrdner, objKonfig.txtInstDirectory.Text)
                            gstrAddOnDefaultPath = "C:\Standard\"
                            ' No to the default-folder question keeps the current path. Yes
                            ' replaces it with gstrAddOnDefaultPath.
                            Antworte("No")
                            objKonfig.cmdDefaultFolder.PerformClick()
                            Assert.Equal(strOrdner, objKonfig.txtInstDirectory.Text)
                            Antworte("Yes")
                            objKonfig.cmdDefaultFolder.PerformClick()
                            Assert.Equal("C:\Standard\", objKonfig.txtInstDirectory.Text)
                        End Sub)
    End Sub

    <Fact>
    Public Sub MSTS_und_OpenRails_Ordner_nur_mit_ihrem_Programm_und_gespeichert()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Ordner")
                            gblnAddOnUpDate01BereitsInstalliert = True
                            Dim strLeer = NeuerOrdner("Ordner\Leer")
                            Dim strMSTS = NeuerOrdner("Ordner\MSTS")
                            Dim strOR = NeuerOrdner("Ordner\OR")
                            Schreibe(strMSTS & "train.exe", "")
                            Schreibe(strOR & "RunActivity.exe", "")
                            ' The answers follow the order the dialogs come. The simulator-path
                            ' button first gets the empty folder, whose refusal takes the OK, and
                            ' then the folder with train.exe. The other button then gets the
                            ' folder with RunActivity.exe.
                            For Each strWahl In {strLeer, "OK", strMSTS, strOR}
                                If strWahl = "OK" Then
                                    Antworte("OK")
                                Else
                                    ' A local declared inside the loop gives each answer lambda
                                    ' its own folder.
                                    Dim strOrdner = strWahl
                                    Antworte(Of frmFolder)(Sub(f)
                                                              f.Dir1.Path = strOrdner
                                                              f.cmdOK.PerformClick()
                                                          End Sub)
                                End If
                            Next
                            Dim objKonfig = Konfiguration()
                            objKonfig.cmdMSTSPath.PerformClick()
                            objKonfig.cmdORPath.PerformClick()
                            ' Only folders containing their program are kept. Both end up in the
                            ' globals and in the settings file in tab-separated form.
                            Assert.Equal({strMSTS, strOR}, {gstrMSTSPath, gstrAddOnOpenRailsPath})
                            Assert.Contains("MSTSPath" & vbTab & "->" & vbTab & strMSTS, Einstellungen())
                            Assert.Contains("OpenRailsPath" & vbTab & "->" & vbTab & strOR, Einstellungen())
                        End Sub)
    End Sub

    <Fact>
    Public Sub Ordnerwahl_zeigt_die_gesuchte_Datei_gefunden_oder_nicht()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Wahl")
                            Dim strOrdner = NeuerOrdner("Wahl\MSTS")
                            ' The picker looks for the file named by this global.
                            gstrfrmFolderTag = "train.exe"
                            Dim objWahl = Formen.frmFolder
                            ' Setting the text box alone updates the warning label; the picker is
                            ' never shown.
                            objWahl.Text1.Text = strOrdner
                            Assert.Contains("NICHT gefunden", objWahl.lblWarnung.Text)
                            ' The label is red (255, 0, 0) when the file is missing and green (0,
                            ' 153, 0) when it is found. Colours are compared as ARGB values.
                            Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), objWahl.lblWarnung.ForeColor.ToArgb())
                            Schreibe(strOrdner & "train.exe", "")
                            ' Here the path has no trailing backslash, and the file is still
                            ' found, so both forms are accepted.
                            objWahl.Text1.Text = strOrdner.TrimEnd("\"c)
                            Assert.Contains("gefunden. Das Verzeichnis scheint ok.", objWahl.lblWarnung.Text)
                            Assert.Equal(Color.FromArgb(0, 153, 0).ToArgb(), objWahl.lblWarnung.ForeColor.ToArgb())
                        End Sub)
    End Sub

    <Fact>
    Public Sub Ordnerwahl_auf_fehlendem_Ordner_zeigt_den_Arbeitsordner()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Fehlt")
                            Dim strListe As String() = Nothing, strLaufwerk As String = Nothing
                            Antworte(Of frmFolder)(Sub(f)
                                                      strListe = f.Dir1.Items.Cast(Of String).ToArray()
                                                      strLaufwerk = f.drvLaufwerkListBox.Drive
                                                      f.cmdCancel.PerformClick()
                                                  End Sub)
                            ' The folder doesn't exist, and after Cancel the function returns the
                            ' path it was given unchanged.
                            Assert.Equal("C:\Versuch\Fehlt\AddOn\", gfncAddOnPfadWaehlen("C:\Versuch\Fehlt\AddOn\", "train.exe"))
                            ' The picker falls back to the working folder. Its list shows the "C:"
                            ' folder made below gstrBasis, and its drive, with any trailing slash
                            ' trimmed, is a prefix of gstrBasis.
                            Assert.Contains("C:", strListe)
                            Assert.StartsWith(strLaufwerk.TrimEnd("/"c), gstrBasis)
                        End Sub)
    End Sub
End Class
