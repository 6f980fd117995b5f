''' <summary>The jobs that end in End (which ends the whole process), each begun as the program begins it.</summary>
Public Module basKindAblaeufe
    ''' <summary>What Main runs after the licence check.</summary>
    Friend Sub WieMainNachDerPruefung()
        subInstallationsStatusErmitteln()
        If Not File.Exists(Echt(gstrUSBStickPath & "Daten\BStE.ini")) Then
            Do While Not gblnSpracheGewaehlt
                Formen.frmSprache.ShowDialog()
            Loop
        End If
        Application.Run(Formen.frmHaupt)
    End Sub

    ''' <summary>Main itself, up to its licence check.</summary>
    Public Sub Start()
        Beantworten()
        Antworte("OK")
        basMain.Main()
    End Sub

    ''' <summary>An option picture and "always close" clicked, then the quit button.</summary>
    Public Sub Ende()
        HinterDerPruefung("Ende", "AddOnPath -> C:\Versuch\Ende\AddOn\" & vbCrLf)
        AddOnAnlegen()
        Beantworten()
        subInstallationsStatusErmitteln()
        Formen.frmHaupt.Show()
        Klick(Formen.frmHaupt.imgWinter)
        Klick(Formen.frmHaupt.chkAlwaysClose)
        Formen.frmHaupt.cmdEnde.PerformClick()
    End Sub

    ''' <summary>An unchanged add-on uninstalled, then the configuration closed.</summary>
    Public Sub Deinstallation()
        KonfigTests.UnveraendertesAddOn("Deinstallation")
        Beantworten()
        Antworte("Yes")
        Antworte("OK")
        Antworte("OK")
        Formen.frmConfig.Show()
        Formen.frmConfig.cmdDeInstalliere.Visible = True   'the designer hides it
        Formen.frmConfig.cmdDeInstalliere.PerformClick()
        Formen.frmConfig.cmdClose.PerformClick()
    End Sub

    ''' <summary>A try by hand: the main window on a stick whose settings name an installed add-on
    ''' (by its full path, as the MSTS start changes the working folder), with the option sets, an
    ''' activity, the simulator stand-ins and an update folder beside the program.</summary>
    Public Sub Hauptfenster()
        HinterDerPruefung("Hand")
        gstrAddOnPath = Echt(gstrAddOnPath)
        AddOnAnlegen()
        For Each strSatz In {"SOUND\WINTER\atmo.wav", "SOUND\SOMMER\atmo.wav", "ACTIVITIES\DE\x.txt", "Manual\Manual_UpDate01_deu.pdf"}
            Schreibe(gstrAddOnPath & "ROUTES\BStE\" & strSatz, strSatz)
        Next
        Schreibe(gstrAddOnPath & "ROUTES\BStE\ACTIVITIES\BSTE01 Morgen.act", "Tr_Activity ( Mode ( 2 ) Name ( ""Morgenzug"" ) Briefing ( ""Fahren Sie\n""+""nach Swinemünde"" ) StartTime ( 8 5 0 ) Season ( 1 ) )")
        Dim strMSTS = NeuerOrdner("Hand\MSTS")
        File.Copy(Simulator("train.exe"), Echt(strMSTS & "train.exe"))
        Formen.frmConfig.fncCreateLink(strMSTS & "train.exe", gstrAddOnPath & "train.exe.lnk")
        Formen.frmConfig.fncCreateLink(strMSTS & "train.exe", gstrAddOnPath & "Launcher.exe.lnk")
        File.Copy(Simulator("RunActivity.exe"), Echt(NeuerOrdner("Hand\OR") & "RunActivity.exe"))
        Schreibe("Usedom_in_den_1920ern UpDate01\ROUTES\BStE\BStE.trk", "")
        If Environment.GetEnvironmentVariable("ERSTER_START") Is Nothing Then Schreibe(gstrUSBStickPath & "Daten\BStE.ini", "AddOnPath -> " & gstrAddOnPath & vbCrLf)
        WieMainNachDerPruefung()
    End Sub
End Module
