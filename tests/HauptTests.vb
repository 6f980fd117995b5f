''' <summary>The main window's jobs (frmHaupt), begun behind the licence check.</summary>
Public Class HauptTests
    ''' <summary>The main window as Main opens it, on an installed add-on.</summary>
    Private Shared Function Hauptfenster() As frmHaupt
        subInstallationsStatusErmitteln()
        Formen.frmHaupt.Show()
        Application.DoEvents()
        Return Formen.frmHaupt
    End Function

    <Fact>
    Public Sub Fensterzaehlung_zaehlt_ein_offenes_Simulatorfenster()
        AufEigenemFaden(Sub()
                            Dim objFenster As New Form With {.Text = "Microsoft Train Simulator"}
                            objFenster.Show()
                            Application.DoEvents()
                            gintTrainInstanzenZaehler = 0
                            EnumWindows(AddressOf fEnumWindowsCallBack, 0)
                            Assert.Equal(1, gintTrainInstanzenZaehler)
                            objFenster.Close()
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
                            gstrAddOnOpenRailsPath = strOR
                            gstrAddOnSprache = "EN"
                            Dim strAkt = gstrAddOnPath & "ROUTES\BStE\ACTIVITIES\"
                            Schreibe(strAkt & "zug b.act", "Tr_Activity ( Mode ( 1 ) Name ( ""Zug B"" ) Briefing ( ""Fahrt\n""+""weiter"" ) StartTime ( 8 5 0 ) Season ( 2 ) )")
                            Schreibe(strAkt & "BSTE01 zug a.act", "Tr_Activity ( Mode ( 2 ) Name ( ""Zug A"" ) Briefing ( ""Kurz"" ) StartTime ( 14 30 0 ) Season ( 0 ) )")
                            Schreibe(strAkt & "explore.act", "Tr_Activity ( Mode ( 0 ) Name ( ""Frei"" ) Briefing ( ""x"" ) StartTime ( 1 0 0 ) Season ( 1 ) )")
                            Schreibe(strAkt & "multi.act", "Tr_Activity ( Mode ( 3 ) Name ( ""Mehr"" ) Briefing ( ""x"" ) StartTime ( 1 0 0 ) Season ( 1 ) )")
                            Dim strListe As String() = Nothing, strZeit = "", strJahreszeit = ""
                            Antworte(Of frmAufgabenListe)(Sub(f)
                                                             strListe = f.lstAufgabenListe.Items.Cast(Of String).ToArray()
                                                             f.lstAufgabenListe.SelectedIndex = 1
                                                             strZeit = f.lblStartTime.Text : strJahreszeit = f.lblSeason.Text
                                                             f.cmdOk.PerformClick()
                                                         End Sub)
                            Hauptfenster().cmdORStart.PerformClick()

                            Assert.Equal({"Zug A UpDate 01", "Zug B"}, strListe)
                            Assert.Equal("8:05 o'clock", strZeit)
                            Assert.Equal("Autumn", strJahreszeit)
                            Assert.Equal("1", gstrIndexLastORAct)
                            Assert.Equal({strAkt & "zug b.act"}, Aufgezeichnet(Echt(strOR & "RunActivity.exe.args")))
                        End Sub)
    End Sub
End Class
