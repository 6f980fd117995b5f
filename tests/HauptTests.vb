''' <summary>The main window's jobs (frmHaupt), begun behind the licence check.</summary>
Public Class HauptTests
    ''' <summary>The main window as Main opens it, on an installed add-on.</summary>
    Private Shared Function Hauptfenster() As frmHaupt
        subInstallationsStatusErmitteln()
        Formen.frmHaupt.Show()
        ' DoEvents processes the messages that Show queued before the test reads the window's
        ' controls.
        Application.DoEvents()
        Return Formen.frmHaupt
    End Function

    ''' <summary>
    ''' Both helpers address files below the route folder ROUTES\BStE of the add-on at
    ''' gstrAddOnPath: Setze writes one, and Inhalt reads one back.
    ''' </summary>
    Private Shared Sub Setze(strDatei As String, strInhalt As String)
        Schreibe(gstrAddOnPath & "ROUTES\BStE\" & strDatei, strInhalt)
    End Sub

    Private Shared Function Inhalt(strDatei As String) As String
        Return File.ReadAllText(Echt(gstrAddOnPath & "ROUTES\BStE\" & strDatei))
    End Function

    <Fact>
    Public Sub Hauptfenster_folgt_den_gespeicherten_Optionen_und_fragt_nach_fehlendem_AddOn_Ordner()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Haupt")
                            AddOnAnlegen()
                            ' gstrAddOnPath is saved here because the ini written next points
                            ' AddOnPath at a folder that doesn't exist, and the dialog's answer
                            ' puts this value back.
                            Dim strAddOn = gstrAddOnPath
                            Schreibe(gstrUSBStickPath & "Daten\BStE.ini", "AddOnPath -> C:\Versuch\Haupt\Fehlt\" & vbCrLf & "SeasonSound -> WINTER" & vbCrLf & "SigLightsOff -> EIN" & vbCrLf & "Sprache -> EN" & vbCrLf & "FensterModus -> AUS" & vbCrLf)
                            ' Opening the window with the missing folder must show frmFolder; this
                            ' queued answer types the saved path into Text1 and confirms, and the
                            ' first assertion shows that it became the add-on path.
                            Antworte(Of frmFolder)(Sub(f)
                                                      f.Text1.Text = strAddOn
                                                      f.cmdOK.PerformClick()
                                                  End Sub)
                            Dim objHaupt = Hauptfenster()
                            Assert.Equal(strAddOn, gstrAddOnPath)
                            ' Each box follows its saved option: WINTER and EIN check their boxes,
                            ' while AUS and a key with no line leave them clear; Sprache EN gives
                            ' the English frame title, and with no MSTSPATH line the MSTS start
                            ' stays disabled.
                            Assert.True(objHaupt.chkSeasonSound.Checked)
                            Assert.True(objHaupt.chkSigLightsOff.Checked)
                            Assert.False(objHaupt.chkNoLevelCrossSound.Checked)
                            Assert.False(objHaupt.chkFensterModus.Checked)
                            Assert.Equal("Options", objHaupt.fraOptions.Text)
                            Assert.False(objHaupt.cmdMSTSStart.Enabled)
                        End Sub)
    End Sub

    <Fact>
    Public Sub Optionsbild_schaltet_sein_Kaestchen_und_die_gespeicherte_Option()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Optionen", "AddOnPath -> C:\Versuch\Optionen\AddOn\" & vbCrLf)
                            AddOnAnlegen()
                            Dim objHaupt = Hauptfenster()
                            ' Each picture belongs to one option box, and a click flips that box
                            ' and its global value: imgWinter goes with chkSeasonSound,
                            ' imgSchranke with chkNoLevelCrossSound, imgRad with chkWheelsToSlow
                            ' and imgSignal with chkSigLightsOff.
                            For Each objBild In {objHaupt.imgWinter, objHaupt.imgSchranke, objHaupt.imgRad, objHaupt.imgSignal}
                                Klick(objBild)
                            Next
                            Assert.True(objHaupt.chkSeasonSound.Checked And objHaupt.chkNoLevelCrossSound.Checked And objHaupt.chkWheelsToSlow.Checked And objHaupt.chkSigLightsOff.Checked)
                            Assert.Equal({"WINTER", "EIN", "EIN", "EIN"}, {gstrAddOnSeasonSound, gstrAddOnNoLevelCrossSound, gstrAddOnWheelsToSlow, gstrAddOnSigLightsOff})
                            ' A second click turns the option back; the season's off value is
                            ' SOMMER, not AUS.
                            Klick(objHaupt.imgWinter)
                            Assert.False(objHaupt.chkSeasonSound.Checked)
                            Assert.Equal("SOMMER", gstrAddOnSeasonSound)
                        End Sub)
    End Sub

    <Fact>
    Public Sub MSTS_und_Editor_Start_Optionsdateien_trk_Byte_und_Argumente()
        AufEigenemFaden(Sub()
                            ' The start changes the working folder, below which the drive-letter paths lie here: this
                            ' add-on folder is named by its full path.
                            HinterDerPruefung("MSTS", "AddOnPath -> " & Echt("C:\Versuch\MSTS\AddOn\") & vbCrLf & "SeasonSound -> WINTER" & vbCrLf & "Sprache -> EN" & vbCrLf)
                            AddOnAnlegen()
                            Dim strMSTS = NeuerOrdner("MSTS\MSTS")
                            File.Copy(Simulator("train.exe"), Echt(strMSTS & "train.exe"))
                            Formen.frmConfig.fncCreateLink(strMSTS & "train.exe", gstrAddOnPath & "train.exe.lnk")
                            Formen.frmConfig.fncCreateLink(strMSTS & "train.exe", gstrAddOnPath & "Launcher.exe.lnk")
                            ' Each variant file holds its own relative path as content, so after a
                            ' start the content of each target file names the variant that was
                            ' copied there.
                            For Each strSatz In {"SOUND\WINTER\atmo.wav", "SOUND\SOMMER\atmo.wav", "SOUND\LC\bue.wav", "SOUND\NOLC\bue.wav", "SigLight\Ein\SigLight_jm.ace", "SigLight\Aus\SigLight_jm.ace", "ACTIVITIES\DE\a.txt", "ACTIVITIES\EN\a.txt", "Manual\Manual_UpDate01_deu.pdf", "Manual\Manual_UpDate01_eng.pdf"}
                                Setze(strSatz, strSatz)
                            Next
                            Directory.CreateDirectory(Echt(gstrAddOnPath & "ROUTES\BStE\TEXTURES"))
                            ' There are two loco variants, and the assertions show which one a
                            ' start has put in TRAINSET\BStE-Lok.
                            Schreibe(gstrAddOnPath & "TRAINS\TRAINSET\BStE-Lok\KI-MSTS\lok.eng", "MSTS")
                            Schreibe(gstrAddOnPath & "TRAINS\TRAINSET\BStE-Lok\KI-OR\lok.eng", "OR")
                            Dim objHaupt = Hauptfenster()
                            ' With the links in place the MSTS start is enabled, unlike in the
                            ' first test.
                            Assert.True(objHaupt.cmdMSTSStart.Enabled)

                            ' A .trk that can't be opened for writing: the message, and the window usable again.
                            Using objSperre As New FileStream(Echt(gstrAddOnPath & "ROUTES\BStE\BStE.trk"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                                ' The locked .trk must raise a message whose OK button this answer
                                ' presses; the FileShare.None handle is held only until End Using,
                                ' so only this first start fails.
                                Antworte("OK")
                                objHaupt.cmdMSTSStart.PerformClick()
                            End Using
                            Assert.True(objHaupt.cmdMSTSStart.Enabled And objHaupt.cmdEnde.Enabled)

                            objHaupt.cmdMSTSStart.PerformClick()
                            SimulatorFensterSchliessen()
                            ' The saved WINTER and EN choose those variants; options with no line
                            ' in the ini take the level-crossing sound from LC and the signal
                            ' lights from Ein, and the manual is taken in its English version.
                            Assert.Equal("SOUND\WINTER\atmo.wav", Inhalt("SOUND\atmo.wav"))
                            Assert.Equal("SOUND\LC\bue.wav", Inhalt("SOUND\bue.wav"))
                            Assert.Equal("SigLight\Ein\SigLight_jm.ace", Inhalt("TEXTURES\SigLight_jm.ace"))
                            Assert.Equal("ACTIVITIES\EN\a.txt", Inhalt("ACTIVITIES\a.txt"))
                            Assert.Equal("Manual\Manual_UpDate01_eng.pdf", Inhalt("Manual_UpDate01.pdf"))
                            Assert.Equal("MSTS", File.ReadAllText(Echt(gstrAddOnPath & "TRAINS\TRAINSET\BStE-Lok\lok.eng")))
                            ' The start writes the value 79 at offset 42 of BStE.trk, the file
                            ' that the lock above kept it from opening.
                            Assert.Equal(79, File.ReadAllBytes(Echt(gstrAddOnPath & "ROUTES\BStE\BStE.trk"))(42))
                            Assert.Contains("Train Simulator ready after", objHaupt.txtEcho.Text)

                            ' The click switches window mode off, saved as AUS as checked below,
                            ' and the next start drops -vm:w from its arguments.
                            Klick(objHaupt.chkFensterModus)
                            Klick(objHaupt.imgRad)
                            objHaupt.cmdMSTSStart.PerformClick()
                            SimulatorFensterSchliessen()
                            objHaupt.cmdMSTSEditorStart.PerformClick()
                            SimulatorFensterSchliessen()
                            ' The failed first start recorded nothing, so the three lines are the
                            ' second start, the start after the click and the editor start.
                            Assert.Equal({"-timeacceleration -mem:512 -vm:w", "-timeacceleration -mem:512", "-runeditor"}, Aufgezeichnet(Echt(strMSTS & "train.exe.args")))
                            Assert.Contains("FensterModus" & vbTab & "->" & vbTab & "AUS", Einstellungen())
                            ' After imgRad switched the wheel option on and both starts ran, the
                            ' OR variant of the loco is the one in place.
                            Assert.Equal("OR", File.ReadAllText(Echt(gstrAddOnPath & "TRAINS\TRAINSET\BStE-Lok\lok.eng")))
                        End Sub)
    End Sub

    <Fact>
    Public Sub Handbuch_nur_wenn_es_da_ist()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Handbuch", "AddOnPath -> C:\Versuch\Handbuch\AddOn\" & vbCrLf)
                            AddOnAnlegen()
                            Assert.False(Hauptfenster().cmdManual.Visible)
                            ' The button follows the file only once subCaptionsHauptForm runs
                            ' again, as it is called here.
                            Setze("Manual_UpDate01.pdf", "%PDF-1.4" & vbLf)
                            Formen.frmHaupt.subCaptionsHauptForm()
                            Assert.True(Formen.frmHaupt.cmdManual.Visible)
                            ' A viewer of the test's own, registered for PDFs in the tests' HOME until the end, records the file xdg-open hands it.
                            Dim strBetrachter = Echt(NeuerOrdner("Handbuch\Betrachter")) & "zeige.sh"
                            ' Run as "sh script file", $0 is the script's own path, so each opened
                            ' file is appended as one line to zeige.sh.args, which Aufgezeichnet
                            ' reads back.
                            File.WriteAllText(strBetrachter, "echo ""$1"" >> ""$0.args""" & vbLf)
                            Dim strEintrag = Environment.GetEnvironmentVariable("HOME") & "/.local/share/applications/betrachter.desktop"
                            Dim strListe = Environment.GetEnvironmentVariable("HOME") & "/.config/mimeapps.list"
                            Try
                                Schreibe(strEintrag, "[Desktop Entry]" & vbLf & "Type=Application" & vbLf & "Name=Betrachter" & vbLf & "Exec=sh " & strBetrachter & " %f" & vbLf & "MimeType=application/pdf;" & vbLf)
                                Schreibe(strListe, "[Default Applications]" & vbLf & "application/pdf=betrachter.desktop" & vbLf)
                                Formen.frmHaupt.cmdManual.PerformClick()
                                ' The click must hand the viewer the full path of the manual in
                                ' the route folder, exactly once.
                                Assert.Equal({Echt(gstrAddOnPath & "ROUTES\BStE\Manual_UpDate01.pdf")}, Aufgezeichnet(strBetrachter & ".args"))
                            Finally
                                ' Removed even when an assertion fails, so no later test opens
                                ' PDFs with this viewer.
                                File.Delete(strEintrag)
                                File.Delete(strListe)
                            End Try
                        End Sub)
    End Sub

    <Fact>
    Public Sub Fensterzaehlung_zaehlt_ein_offenes_Simulatorfenster()
        AufEigenemFaden(Sub()
                            Dim objFenster As New Form With {.Text = "Microsoft Train Simulator"}
                            objFenster.Show()
                            Application.DoEvents()
                            ' The counter is reset before each EnumWindows pass, so each assertion
                            ' sees the count of that one enumeration; a plain form titled like the
                            ' simulator's window is enough to be counted.
                            gintTrainInstanzenZaehler = 0
                            EnumWindows(AddressOf fEnumWindowsCallBack, 0)
                            Assert.Equal(1, gintTrainInstanzenZaehler)
                            objFenster.Close()
                            ' After Close, DoEvents lets the window go away before the second
                            ' pass, which must then count nothing.
                            Application.DoEvents()
                            gintTrainInstanzenZaehler = 0
                            EnumWindows(AddressOf fEnumWindowsCallBack, 0)
                            Assert.Equal(0, gintTrainInstanzenZaehler)
                        End Sub)
    End Sub

    <Fact>
    Public Sub OpenRails_Start_Aufgabenliste_und_der_gewaehlte_Pfad_an_RunActivity()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("OpenRails")
                            AddOnAnlegen()
                            Dim strOR = NeuerOrdner("OpenRails\OR")
                            File.Copy(Simulator("RunActivity.exe"), Echt(strOR & "RunActivity.exe"))
                            ' These are set directly rather than through the settings file;
                            ' gstrAddOnSprache EN gives the English labels checked below.
                            gstrAddOnOpenRailsPath = strOR
                            gstrAddOnSprache = "EN"
                            Dim strAkt = gstrAddOnPath & "ROUTES\BStE\ACTIVITIES\"
                            ' explore.act and multi.act, with modes 0 and 3, stay out of the list;
                            ' the BSTE01 prefix of the file name makes Zug A show as Zug A UpDate
                            ' 01.
                            Schreibe(strAkt & "zug b.act", "Tr_Activity ( Mode ( 1 ) Name ( ""Zug B"" ) Briefing ( ""Fahrt\n""+""weiter"" ) StartTime ( 8 5 0 ) Season ( 2 ) )")
                            Schreibe(strAkt & "BSTE01 zug a.act", "Tr_Activity ( Mode ( 2 ) Name ( ""Zug A"" ) Briefing ( ""Kurz"" ) StartTime ( 14 30 0 ) Season ( 0 ) )")
                            Schreibe(strAkt & "explore.act", "Tr_Activity ( Mode ( 0 ) Name ( ""Frei"" ) Briefing ( ""x"" ) StartTime ( 1 0 0 ) Season ( 1 ) )")
                            Schreibe(strAkt & "multi.act", "Tr_Activity ( Mode ( 3 ) Name ( ""Mehr"" ) Briefing ( ""x"" ) StartTime ( 1 0 0 ) Season ( 1 ) )")
                            Schreibe(gstrAddOnPath & "TRAINS\TRAINSET\BStE-Lok\KI-MSTS\lok.eng", "MSTS")
                            Schreibe(gstrAddOnPath & "TRAINS\TRAINSET\BStE-Lok\KI-OR\lok.eng", "OR")
                            ' Only the source of the lights variant exists, with no TEXTURES
                            ' folder; the last assertion shows that the Open Rails start doesn't
                            ' create that folder.
                            Setze("SigLight\Ein\SigLight_jm.ace", "ohne TEXTURES")
                            Dim strListe As String() = Nothing, strZeit = "", strJahreszeit = ""
                            Antworte(Of frmAufgabenListe)(Sub(f)
                                                             strListe = f.lstAufgabenListe.Items.Cast(Of String).ToArray()
                                                             ' Index 1 is Zug B: its StartTime ( 8 5 0 ) shows as
                                                             ' 8:05 o'clock and its Season ( 2 ) as Autumn, and
                                                             ' the index is kept in gstrIndexLastORAct as the
                                                             ' string 1.
                                                             f.lstAufgabenListe.SelectedIndex = 1
                                                             strZeit = f.lblStartTime.Text : strJahreszeit = f.lblSeason.Text
                                                             f.cmdOk.PerformClick()
                                                         End Sub)
                            Hauptfenster().cmdORStart.PerformClick()

                            Assert.Equal({"Zug A UpDate 01", "Zug B"}, strListe)
                            Assert.Equal("8:05 o'clock", strZeit)
                            Assert.Equal("Autumn", strJahreszeit)
                            Assert.Equal("1", gstrIndexLastORAct)
                            ' RunActivity gets the chosen file's path as the program writes it, as
                            ' one argument even though it contains a space.
                            Assert.Equal({strAkt & "zug b.act"}, Aufgezeichnet(Echt(strOR & "RunActivity.exe.args")))
                            Assert.Equal("OR", File.ReadAllText(Echt(gstrAddOnPath & "TRAINS\TRAINSET\BStE-Lok\lok.eng")))
                            Assert.False(Directory.Exists(Echt(gstrAddOnPath & "ROUTES\BStE\TEXTURES")))
                        End Sub)
    End Sub
End Class
