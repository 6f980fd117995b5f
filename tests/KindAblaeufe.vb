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

    ''' <summary>Job 1: Main itself, up to its licence check.</summary>
    Public Sub Start()
        Beantworten()
        Antworte("OK")
        basMain.Main()
    End Sub

    ''' <summary>Job 8: an option picture and "always close" clicked, then the quit button.</summary>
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

    ''' <summary>Job 11: an unchanged add-on uninstalled, then the configuration closed.</summary>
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

    ''' <summary>A try by hand: the main window on a stick whose settings name an installed add-on.</summary>
    Public Sub Hauptfenster()
        HinterDerPruefung("Hand")
        AddOnAnlegen()
        Schreibe(gstrUSBStickPath & "Daten\BStE.ini", "AddOnPath" & vbTab & "->" & vbTab & gstrAddOnPath & vbCrLf & "Sprache" & vbTab & "->" & vbTab & "DE" & vbCrLf)
        WieMainNachDerPruefung()
    End Sub
End Module
