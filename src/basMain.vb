Module basMain
    Public gblnEntwicklerModus As Boolean   'muss True sein, wenn im Entwicklungsmodus gearbeitet wird.

    Public gstrfrmFolderTag As String               'wurde zur Zeit nicht verwendet
    Public gstrWarnungText As String                'wurde zur Zeit nicht verwendet


    '------------------------------------------------------------------------
    '
    'Globalisatoren (global variables)
    'vom Programm generiert (nachstehend)
    '
    '------------------------------------------------------------------------
    Public gblnAddOnBereitsInstalliert As Boolean   'muss True sein, wenn Route "BStE" installiert ist (dann install-Button bei Start disablen!)
    Public gblnAddOnUpDate01BereitsInstalliert As Boolean = False   'muss True sein, wenn UpDate01-Dateien installiert sind (weil ein spez. File gefunden wurde)
    Public gcstrDefaultUSBStickSeriennummerCryptCharNull As String
    Public gblnMSTSFound As Boolean 'muss True sein, wenn MSTS "train.exe" innerlab der Registry Settings gefunden wurde.
    Public gblnZustimmung As Boolean        'Wenn User Lizensbestimmungen akzeptiert, muss das TRUE sein, sonst läuft die App nicht.
    Public Const gcstrKryptKonstante As String = "gdxkiohbtdescvbhgtft"     'es kann irgendeinString sein, nur nicht kleiner als 20 und bis 50
    Public gcstrDefaultUSBStickSeriennummer As String
    Public gcstrDefaultUSBStickSeriennummerCrypt As String
    Public gstrOBTEDEXStickSeriennummer As String                'ermittelte vom USB-Stick USEDOM1920-Extension eingelesen Seriennummer
    Public gstrOBTEDEXStickSeriennummerCrypt As String
    Public gstrOBTEDEXStickSeriennummerCryptCharNull As String  'ist die CryptStickSeriennummer mit einem \0 nach jedem Zeichen! Wird als Vergleichsstring benötigt!
    Public gstrCopyRight As String
    Public gstrArrDateiNamen() As String    'für die subLiesDatei...() - Routine für FileName in Dir (nur obere Ebene), bzw. für dir und sub-Verzeichnisse
    Public gintArrDateiAnzahl As Integer    'für die subLiesDatei...() - Routine, enthält die Anzahl der eingelesenen Dateien in gstrArrDateiNamen()
    Public gstrEnthalteneDatei As String    'enthelt den gesuchten Suffix-String.
    Public gblnSpracheGewaehlt As Boolean   'Wird True, wenn der User eine Sprache gewählt hat und der Window empfang verlassen werden kann.
    Public gclrbackFarbe As Double     'frmDateiname.BackColor  'is background Color of many Windows Nebeneinander
    Public gclrFarbeGrau As Double     'the actual grey backcolor of windows, that are not in use by the moment
    Public gclrFarbeMSTS As Double = &H7AF3FF     'the actual color of MSTSTrainNames in the windows
    Public gclrFarbeORTS As Double = &H9DE263    'the actual color of OR Train Names in the windows
    Public gblnfrmFolderOK As Boolean
    Public gstrfrmFolder As String
    Public gfrmFolderText As String = "Wähle ein Verzeichnis..."  'Beginntext für die Datei-&Folder-Auswahl
    Public gblnEditor As Boolean    'wird true, wenn geklickt!
    Public gstrIndexLastORAct As String = "0"   'zuletzt benutzter Index von Log... Actvities in den listboxen!
    Public gstrMSTSGleisShapes(544) As String
    Public gstrMSTSGLOBALTexturen(30) As String
    Public gstrMSTSSound(492) As String
    Public Declare Function ShellExecute Lib "shell32" Alias "ShellExecuteA" (ByRef hwnd As Integer, ByVal Operation As String, ByVal Filename As String, ByVal Parameters As String, ByVal Directory As String, ByVal ShowCommand As Integer) As Integer
    Public gvarMsgBoxAntwort As Object                  'Rückgabewert der letzten MsgBox
    Public gstrAufgabenDateiNameGewaehlt As String      'Die Datei, die ausgewählt wurde.
    Public gblnAusstiegNachDeinstallation As Boolean     'Exit in Load nach deinstalation maximieren (Win7), sonst flackert er durch (Win7 Problem)
    Public Declare Function EnumWindows Lib "user32" (ByVal x As MyDelegateCallBack, ByVal y As Integer) As Integer
    Public Delegate Function MyDelegateCallBack(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean
    Public Declare Auto Function GetWindowText Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal lpString As String, ByVal cch As Integer) As Integer
    Public goptDeutschEnabled_last As Boolean                           'Zustand vor MessageBox... bleibt erhalten hier.
    Public goptEnglischEnabled_last As Boolean                          'Zustand vor MessageBox... bleibt erhalten hier.
    Public gcmdCloseEnabled_last As Boolean                             'Zustand vor MessageBox... bleibt erhalten hier.
    Public gcmdDefaultFolderEnabled_last As Boolean                     'Zustand vor MessageBox... bleibt erhalten hier.
    Public gcmdSuchenEnabled_last As Boolean                            'Zustand vor MessageBox... bleibt erhalten hier.
    Public gtxtInstDirectoryEnabled_last As Boolean                     'Zustand vor MessageBox... bleibt erhalten hier.
    Public gcmdInstalliereEnabled_last As Boolean                       'Zustand vor MessageBox... bleibt erhalten hier.
    Public gcmdDeInstalliereEnabled_last As Boolean                     'Zustand vor MessageBox... bleibt erhalten hier.
    Public gcmdLnkDeskEnabled_last As Boolean                           'Zustand vor MessageBox... bleibt erhalten hier.
    Public gcmdLnkProgEnabled_last As Boolean                           'Zustand vor MessageBox... bleibt erhalten hier.
    Public gcmdMSTSPathEnabled_last As Boolean                           'Zustand vor MessageBox... bleibt erhalten hier.
    Public gcmdORPathEnabled_last As Boolean                           'Zustand vor MessageBox... bleibt erhalten hier.

    'MSTS Datei Variablen:
    Public gstrMSTSPath As String                       'MSTS Basisverzeichnispfad. wird in fncAddOnPathFromRegistry () abgefragt.
    Public gcstrMSTSRegCategorie As String
    Public gcstrMSTSRegAPPLICATIONNAME As String
    Public gcstrMSTSRegSECTION As String
    Public gstrMSTSRegKeyEXEPath As String
    Public gstrMSTSRegKeyPath As String
    Public gstrMSTSGui() As String
    Public gstrMSTSRootes() As String
    Public gstrMSTSRegPath As String                    'zwischenstring aus Registry auslesen.
    Public gstrAddOnNameROUTE As String                 'Dieser Name wird für das ROUTES-Verzeichnis der Route verwendet.
    ' ist auch der ROUTE-Ordnername des Addon
    Public gstrAddOnPath As String                      'Basisverzeichnispfad für das Addon (!!! Addon-Basispfad für route-Var vorhanden )
    Public gstrAddOnDefaultPath As String               'enthält den default Pfad, so wie er nach def. ist (MyProjekt_Extract()-Routine.
    Public gstrAddOnPathFromReg As String               'Inhalt des exe-files aus dem Registry, ABER objektbezogen (x86 oder x64 spez)
    Public gstrAddOnRegKeyPath As String                'enthält den String syririo\Earlies\Passau... 'Pfad in der Registry Basisverzeichnispfad neu
    Public gstrAddOnName As String                      'Komplett-Name des AddOns, z.B. "BStE" ! oder "Passau im Wandel der Zeit"
    Public gstrAddOnOriginalName As String              'als String ohne UpDate Kennung, z.B. "Passau im Wandel der Zeit"
    Public gstrAddOnNameEXEPur As String                'Pur-Ident-Name des Addon, Start-Input für Root-Ordnername des Routes! und AddOn-Exe-Startername
    Public gstrAddOnNameEXE As String                   'Dateiname des StartFiles, wird in Registry eingetragen mit "Programm-Compatibility: MSTS at administrator state!"
    Public gstrAddOnTRKDatei As String                  'Dateiname der Trackdatenbasis, für das MSTS-Startmenü, liegt unter ...\Routes\ROUTENAME\herein
    Public gstrFrmHauptText As String                   'Titeltext für frmMaike.Text, Kontrolle, ob eine Instanz des OBTEDEX läuft (Ausstieg!)
    Public gstrUSBStickPath As String                   'USB-Stick Path. wird in gfncstrUSBStickGefunden() abgefragt
    Public gstrUSBStickSize As String                   'USB-Stick Size. Wird in gblnUSBStickGefunden() beschrieben
    Public gstrUSBOS As String                          'USB-Stick Operations-System, als Format, in dem die Case bearbeitet wird
    Public gstrUSBStickSerialNumberCrypt As String
    Public gstrUSBStickSerialNumber As String
    Public dblAbWelchemByte As Double                   'ab welchem Byte soll der GetFile Later beginnen mit dem Filevergleich?

    '---------------Variables for Registry Access--------------------------------------------
    Public gcstrAddOnRegKey As String                   'Path in der Registry Basisverzeichnispfad
    Public gcstrAddOnRegKeySub As String
    Public gcstrAddOnRegCategorie As String             'Registry Basisverzeichnispfad Hauptgruppe, wo der Unter-Ordnungs-Path gesucht wird:
    Public Const gcintAddOnRegistryVarAnzahl As Integer = 16   'Anzahl der Registryvariablen des Addons (variablen-, einträge-)
    '------Daraus entstehendes Array:
    'gstrAddOnRegistryObject(0,0) bis gstrAddOnRegistryObject(gcintAddOnRegistryVarAnzahl - 1,1) 
    '---------------End Variables for Registry Access--------------------------------------------

    '------- gstrAddon… (gcint… )Variable Inhalte der Registry: --------------------------------------------
    Public gstrAddOnFensterModus As String
    Public gstrAddOnSeasonSound As String                       '"Winter" or "Sommer"
    Public gstrAddOnNoLevelCrossSound As String                 '"EIN" oder "AUS"
    Public gstrAddOnOpenRailsPath As String                     '"path:\"
    Public gstrAddOnAlwaysClose As String                       '"EIN" or "AUS"
    Public gstrAddOnSprache As String                           '2 Stellige Ländersprache, z.Z. "DE" oder "EN"
    Public gstrAddOnWheelsToSlow As String                       '"EIN" or "AUS"
    Public gstrAddOnSigLightsOff As String                       '"EIN" or "AUS"
    Public gstrRegRootFileAnzahl As String                       'Registrizy Entry, wie viel Files bei Install kopiert wurden in ROOT-Verzeichnis
    Public gstrRegROUTESFileAnzahl As String                     'Registrizy Entry, wie viel Files bei Install kopiert wurden in ROUTES-Verzeichnis
    Public gstrRegTRAINS_TRAINSETFileAnzahl As String           'Registrizy Entry, wie viel Files bei Install kopiert wurden in TRAINS\TRAINSET-Verzeichnis
    Public gstrRegTRAINS_CONSISTSFileAnzahl As String           'Registrizy Entry, wie viel Files bei Install kopiert wurden in TRAINS\CONSISTS-Verzeichnis
    Public gstrRegACTIVITIESFileAnzahl As String                'Registry Entry, wie viel Activities gibt es zur Auswahl
    '------- gstrAddon … ( gcint… ) Variable Inhalte der Registry: --------------------------------------------

    Public gintTrainInstanzenZaehler As Integer                  'Zählt die Trainapplikationen (am ende aber nur KONTROLL-Variable!
    Public gintAppZaehler As Integer                            'Zählt alle Apps. bei Konflikten mit Anzahl >= 2 kein Start des Programms.

    '------------------------------------------------------------------------
    'Ende Globalisatoren (global variables)
    '------------------------------------------------------------------------

    Sub Main()
        '--- Ist der USB-Stick mit der OBTEDEX-Start.exe angesteckt?

        Dim objFSO = CreateObject("Scripting.FileSystemObject")

        Dim blnHauAppExeInstalliert As Boolean = False
        Dim lngLParam As Long
        Dim strHauAppExePath As String = ""
        Dim strVersion As String = ""
        '----------------- ist der Developer-Modus dabei? JA! ---------------------------
        gblnEntwicklerModus = fncblnEntwicklungsumgebung()
        Dim objCrypt_1 As New class_rss_crypt               '1 class instanz aus class_rss_crypt.vb 
        ' Start of the byte range searched in the stick exe. The end is 1.5 times this value (see
        ' 544).
        dblAbWelchemByte = 200000           '40000000 bei (40000kByte)

        '----------------- Addon Copyrights ---------------------------
        '----------------- Registry Basis Filing Path ----------------------  replaced in main
        '----------------- eigentümer Name des Addons ----------------------
        gcstrDefaultUSBStickSeriennummer = "karlbeispielkarlbeispiel"        'muss gleich groß sein, wie die verschlüsselte Datei		
        gstrUSBStickSerialNumberCrypt = Trim("otsfxrnqqsjwotsfxrnqqsjw")
        gstrOBTEDEXStickSeriennummer = ""                   'wird ermittelt von function: gfncstrUSBStickGefunden()
        '----------------- End Core-Registryname ------------------------

        Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly
        Dim objAssemblyName As System.Reflection.AssemblyName = objAssembly.GetName
        Dim objVersion As System.Version = objAssemblyName.Version
        gstrCopyRight = objVersion.ToString
        gblnAddOnBereitsInstalliert = False
        gblnAusstiegNachDeinstallation = False
        gblnMSTSFound = False                       'wird nur true, wenn auch ein absoluter Pfad udn train.exe in der path+i entrhalten sind.
        gclrbackFarbe = &HD8C9AF   'Backcolor in all windows
        gclrFarbeGrau = &HC8D0D4   'Shapes Name in the different Stations
        gstrIndexLastORAct = "0"
        '-------------- MSTS Globale Parameter ------------------
        gcstrMSTSRegCategorie = "Software"                  'Registry Kategorie eintrag für MSTS
        gcstrMSTSRegAPPLICATIONNAME = "Microsoft\Microsoft Games\Train Simulator"  'Registry APPLICATIONNAME-Eintrag MSTS
        gcstrMSTSRegSECTION = "1.0"                       'Registry Folder Untereinteig MSTS
        '-------------------------------------------------------- 
        gstrUSBStickSize = ""            'gestzt in Routine Computerausstattung-Check...
        gstrUSBOS = "FAT32"              '
        gstrAddOnNameROUTE = "BStE"               'Dieser Name wird für die Route und für das ROUTES-Verzeichnis verwendet (gibt es )
        gstrAddOnNameEXEPur = objAssemblyName.Name      'ClassFilename (Internname=Startname des Addons)! bei alle Installationen gleich!
        ' The exe name follows the assembly name, so renaming the assembly changes the name
        ' searched for in fEnumWindowsCallBack.
        gstrAddOnNameEXE = gstrAddOnNameEXEPur & ".exe"   'Dateiname in der Registry (muss gleich auch das Start-ZIP-Ausführname sein!)
        gstrAddOnName = "Usedom in den 1920ern UpDate01"                      'aktueller Name des Addons. kann auch "BStE", oder "Passau im Wandel der Zeit" sein.(mit blanks)
        gstrAddOnOriginalName = "Usedom in den 1920ern"              'Original-Dateiname ohne UpDate-Hinweisangabe
        ' Example result: "Usedom in den 1920ern UpDate01"  Start, quoted and with two spaces. The
        ' fEnumWindowsCallBack needs an exact match, so the main form's title must be built the
        ' same way.
        gstrFrmHauptText = Chr(34) & gstrAddOnName & Chr(34) & "  Start"  'frmMaike.Text, "...UpDate_01.exe!" oder "UpDate01.exe!" etc.muss gleichlautend sein
        ' Left(..., 3) keeps only the drive root of Program Files, e.g. "C:\", giving
        ' C:\syririo\MSTSAddOns\Usedom_in_den_1920ern\ with spaces replaced by underscores.
        gstrAddOnPath = Left(My.Computer.FileSystem.SpecialDirectories.ProgramFiles, 3) & "syririo\MSTSAddOns\" & Replace("Usedom in den 1920ern", " ", "_") & "\"     'in der EntwicklerUmgebung aktueller AddOnPath-root erstellt
        gstrAddOnDefaultPath = gstrAddOnPath             '1. von Haupt definierter AddOn: BasisPfad (UpDate01 nicht dabei, der wird hier separat behandelt!
        gcstrAddOnRegCategorie = "Software"                 'Registry Kategorie eintrag
        gcstrAddOnRegKey = "syririo"
        gcstrAddOnRegKeySub = "AddOn_BStE_01.00"          'muss gleichlautend sein, wie Dateiname in KonfigDatei "AddOn_BStE_01.00". der Punktsyntax ist Pflicht!
        gstrAddOnTRKDatei = "BStE.trk"
        gstrAddOnSeasonSound = "Sommer"        'aktualisierter Sound-Wert von Registry eingelesen in "UserInteface" MSTS!
        gstrAddOnNoLevelCrossSound = "AUS"                  'default: "EIN": Cowhead hinzuschalten!
        gstrAddOnOpenRailsPath = ""                         'default: ""
        gstrAddOnAlwaysClose = "AUS"                        'default: "EIN"
        gstrAddOnFensterModus = "EIN"              'default: "EIN"
        gstrAddOnSprache = "DE"               'Fenstersprache: "DE" or "EN"
        gstrAddOnWheelsToSlow = "AUS"              'default: "AUS"
        gstrAddOnSigLightsOff = "AUS"              'default: "AUS"
        gintTrainInstanzenZaehler = 0
        gintAppZaehler = 0

        '-------------- MSTS Globale Parameter ------------------
        '------------------------------------------------------------------------------------------------------------
        'Start-Aktionen: Suchen auf allen laufenden Win-Fenstern
        'Kontroll-Zustand: 1. Instanz oder Instanz bereits gestartet soll Gestartete "war offen" -Instanz starten.
        '------------------------------------------------------------------------------------------------------------

        'Start- und Tools-App darf nicht doppelt laufen! Probieren, ob "Start-Add-… -exe" oder "AddOn_…01.00.exe" bereits aufgerufen sind:
        EnumWindows(AddressOf fEnumWindowsCallBack, lngLParam)

        gstrUSBStickPath = gfncstrUSBStickGefunden(gstrOBTEDEXStickSeriennummer)

        ' At this point gstrAddOnSprache still holds the "DE" set at 185, so these messages come
        ' out in German.
        If gstrUSBStickPath = "" Then
            If UCase(gstrAddOnSprache) = "DE" Then
                gvarMsgBoxAntwort = MsgBox("Kann den originalen USB-Stick für " & Chr(34) & gstrAddOnOriginalName & Chr(34) & " nicht finden!", , "USB-Stick nicht gefunden!")
            Else
                gvarMsgBoxAntwort = MsgBox("Can't find the original USB stick for " & Chr(34) & gstrAddOnOriginalName & Chr(34) & "!", , "USB stick not found!")
            End If
            End
        End If
        ' The stick serial is only set when a stick was found, so this runs after the empty-path
        ' exit above.
        gstrOBTEDEXStickSeriennummerCrypt = objCrypt_1.Codieren(gstrOBTEDEXStickSeriennummer, gcstrKryptKonstante)  'crypten der Seriennumemr mit Algo rot13+ konst.
        ' The 2_0_1_0 folder is tried before 2_0_0_0, and both before an exe in the stick root.
        ' Only the root case reads the version marker.
        If objFSO.FileExists(gstrUSBStickPath & "Application Files\OBTEDEX-Start_2_0_1_0\OBTEDEX-Start.exe") Then
            strHauAppExePath = gstrUSBStickPath & "Application Files\OBTEDEX-Start_2_0_1_0\OBTEDEX-Start.exe"
            blnHauAppExeInstalliert = True
        ElseIf objFSO.FileExists(gstrUSBStickPath & "Application Files\OBTEDEX-Start_2_0_0_0\OBTEDEX-Start.exe") Then
            strHauAppExePath = gstrUSBStickPath & "Application Files\OBTEDEX-Start_2_0_0_0\OBTEDEX-Start.exe"
            blnHauAppExeInstalliert = True
        ElseIf objFSO.FileExists(gstrUSBStickPath & "OBTEDEX-Start.exe") Then
            strHauAppExePath = gstrUSBStickPath & "OBTEDEX-Start.exe"

            ' Opens the exe as text (1 = for reading, 0 = don't create, -2 = system default
            ' format) so its embedded strings can be searched with InStr.
            Dim tsVer = objFSO.OpenTextFile(strHauAppExePath, 1, 0, -2)      'strFilePath = Die Datei welche gelesen werden soll
            strVersion = ""
            strVersion = tsVer.ReadAll
            tsVer.Close
            ' Removing the zeros turns UTF-16 strings in the binary into plain text, so
            ' "Version1." can be found.
            strVersion = Replace(strVersion, Chr(0), "")            'alle Nullstellen aus dem source-String herausfiltern
            ' Without the marker the path is cleared but the flag is set, so the serial check
            ' below finds no file and the program ends. With the marker the serial check is
            ' skipped.
            If InStr(strVersion, "Version1.") = 0 Then
                strHauAppExePath = ""
                blnHauAppExeInstalliert = True
            Else
                blnHauAppExeInstalliert = False
            End If

        End If
        If blnHauAppExeInstalliert = True Then
            If gfncblnOBTEDEXStartExeSeriennummer(strHauAppExePath) = False Then
                If UCase(gstrAddOnSprache) = "DE" Then
                    gvarMsgBoxAntwort = MsgBox("Der USB-Stick ist leider nicht im Originalzustand!")
                Else : gvarMsgBoxAntwort = MsgBox("The USB-stick is not in the original condition!")
                End If
                End
            End If
        End If
        ' Sets the installed flags and the MSTS path before any form reads them.
        subInstallationsStatusErmitteln()                   'neu in main()

        ' The window opens only when no matching window was counted. Otherwise exactly one of the
        ' messages below is shown, the add-on check first, and End stops the process.
        If gintTrainInstanzenZaehler = 0 And gintAppZaehler = 0 Then                           'wenn weder Train.exe noch eine App. aktiv ist.
            '--------gstrAddOnPathFromReg aussetzen, wenn ein Update durchgeführt wird

            Dim strAddOnPathFromReg As String = ""

            strAddOnPathFromReg = fncAddOnPathFromRegistry()

            Dim aktDir As String = CurDir()             'aktuelle Dir merken (Installationsverzeichnis der Basis-Dateien

            If Right(aktDir, 1) <> "\" Then
                aktDir = aktDir & "\"
            End If

            ' At the first start, before the stick holds settings, the language is chosen first.
            If Not objFSO.FileExists(gstrUSBStickPath & "Daten\" & gstrAddOnNameROUTE & ".ini") Then
                Do While Not gblnSpracheGewaehlt
                    frmSprache.ShowDialog()
                Loop
            End If

            ' Blocks until frmHaupt closes, then Main returns and the program ends.
            Application.Run(frmHaupt)
        Else        'gintAppZaehler > 0
            If gintAppZaehler > 0 Then              '>0, da er sich selbst mitzählt
                If UCase(gstrAddOnSprache) = "DE" Then
                    gvarMsgBoxAntwort = MsgBox(Chr(34) & gstrAddOnName & Chr(34) & " ist bereits aufgerufen. ", , gstrAddOnName & " läuft bereits!")
                Else
                    gvarMsgBoxAntwort = MsgBox(Chr(34) & gstrAddOnName & Chr(34) & " is already running. ", , gstrAddOnName & " runs already!")
                End If
                End
            End If
            If gintTrainInstanzenZaehler > 0 Then
                If UCase(gstrAddOnSprache) = "DE" Then
                    gvarMsgBoxAntwort = MsgBox("Bitte beenden Sie Microsoft Train Simulator zunächst und versuchen Sie es dann nochmal." & vbCr & vbCr _
                    & "(Irgendeine Anwendung mit Namen " & Chr(34) & "Train Simulator" & Chr(34) & " läuft bereits, möglicherweise auch nur ein Fenster mit diesem Namen.)", , "Microsoft Train Simulator läuft bereits?")
                Else
                    gvarMsgBoxAntwort = MsgBox("Please close Microsoft Train Simulator first and then try again." & vbCr & vbCr _
                    & "(May be it is a further application running with the name " & Chr(34) & "Train Simulator" & Chr(34) & ", for instance an explorer window.)", , "Microsoft Train Simulator is running?")
                End If
                End
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows frmFolder and returns the chosen folder. The result is never a bare drive: on cancel
    ''' or a drive-only choice the passed path comes back.
    ''' </summary>
    Function gfncAddOnPfadWaehlen(strPath As String, strFindeDateiTag As String) As String
        Dim objFSO = CreateObject("Scripting.FileSystemObject")

        gfncAddOnPfadWaehlen = strPath

        'Optionen:

        If UCase(gstrAddOnSprache) = "DE" Then gfrmFolderText = "Wähle das Installationsverzeichnis von " & Chr(34) & gstrAddOnOriginalName & Chr(34) Else gfrmFolderText = "Select directory of " & Chr(34) & gstrAddOnOriginalName & Chr(34) 'Beginntext für die Datei-&Folder-Auswahl
        gstrfrmFolderTag = strFindeDateiTag

        frmFolder.Text1.Text = strPath

        ' The drive list is set before Dir1.Path, and only for an existing folder. Otherwise Dir1
        ' keeps its previous location.
        If objFSO.FolderExists(strPath) Then frmFolder.drvLaufwerkListBox.Drive = Left(strPath, 3)    'Kontrolle, ob Basispfad da ist

        If objFSO.FolderExists(strPath) Then frmFolder.Dir1.Path = strPath

        ' Shows Dir1's real path, which differs from strPath when that folder doesn't exist.
        frmFolder.Text1.Text = frmFolder.Dir1.Path
        frmFolder.ShowDialog()

        If gblnfrmFolderOK Then gfncAddOnPfadWaehlen = gstrfrmFolder

        ' Three characters or fewer means a drive root like "C:\". The warning also shows when
        ' strPath itself is that short.
        If Len(Trim(gfncAddOnPfadWaehlen)) <= 3 Then
            gfncAddOnPfadWaehlen = strPath              'Brauche einen Unterordner des Laufwerks, sonst den Ursprungspfad genommen.
            If UCase(gstrAddOnSprache) = "DE" Then
                MsgBox("Pfad darf nicht nur Laufwerk sein! Geben Sie ein Unterverzeichnis an.")
            Else
                MsgBox("Path must be more than a drive! You have to select a subfolder.")
            End If
        End If
        '--------------------------muss bei Abbruch bleuben wie die übergabeadresse.
    End Function

    Function fEnumWindowsCallBack(hWnd As Long, lpData As Long) As Long

        Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly
        Dim objAssemblyName As System.Reflection.AssemblyName = objAssembly.GetName

        ' A non-zero return keeps EnumWindows going through all top-level windows.
        fEnumWindowsCallBack = 1

        Dim strFensterTitel As String = Space(260)
        ' GetWindowText returns the number of characters copied, so Left drops the rest of the
        ' 260-space buffer. Longer titles are cut at 259 characters.
        Dim lngTitelLaenge As Long = GetWindowText(hWnd, strFensterTitel, 260)
        strFensterTitel = Left(strFensterTitel, lngTitelLaenge)                        'Well in strFensterTitel steht nicht nur der Titel, es ist irgendein Windowstitel

        ' In VB And binds tighter than Or. This counts a title that contains "Train Simulator" and
        ' doesn't end in a space, or any title containing "FÜHRERSTAND-EDITOR". InStr gives a
        ' position, and the bitwise And with -1 keeps it non-zero only when the space test is
        ' True. Any window title counts, e.g. an explorer window.
        If InStr(strFensterTitel, "Train Simulator") And (Not Right(strFensterTitel, 1) = " ") Or _
           InStr(strFensterTitel, "FÜHRERSTAND-EDITOR") Then
            gintTrainInstanzenZaehler += 1
        End If
        ' Only exact title matches count: the bare assembly name, or the full main-form title
        ' built in Main.
        If strFensterTitel = objAssemblyName.Name Or strFensterTitel = gstrFrmHauptText Then gintAppZaehler += 1 'einmal pures Addon (kein 01.00 am schluß), und einmal den Window-Text zählen.

    End Function

    ''' <summary>
    ''' Fills gstrArrDateiNamen from index 1 on: subfolder names first (only when
    ''' blnAuchVerzeichnisse), then files whose name contains strSuffix anywhere. An empty suffix
    ''' takes every file.
    ''' </summary>
    Sub subLiesDateiFeld(VerzeichnisName, blnAuchVerzeichnisse, strSuffix)       'strSuffix String, der als Trenner in der Filefeld-Auswahl dient. Hier: ".dynatract"

        'lists all dynaTrack file in a directory according to its nominal radius
        'Use: -.vbproj-Referenz über "Project/Projekteigenschaften/Referenzen/Microsoft Scriptingruntime.dll" file.

        'Dir "*" * Directory e.g. *.MIL *.DEU *.* *x.mil :

        'Deklarierung der verwendeten Variablen:   
        On Error GoTo FileCheckError

        Dim Fso As Object                       'fso ist jetzt das FileSystemObjekt Scripting.FilesystemObject
        Dim objFS, objF, objSF                  ' FileSystem, File, SubFiles, in einer Schleife.
        Dim objFoI, objSFoI                     'auch alle Files und Subfiles in Folder

        Fso = CreateObject("Scripting.FileSystemObject")
        objFS = Fso.GetFolder(VerzeichnisName)                    'objFS ist jetzt das Verzeichnisobjekt
        objFoI = objFS.Files                  'das Verzeichnis Files in Files selektiert
        objSFoI = objFS.SubFolders            'Alle Subverzeichnisse ermitteln, wenn i.O.

        'Die Befehle für die objFolderInhalt-Besetzung sind:
        '"objFolderInhalt.Attributes                Retrieves or sets the attributes of a Folder or File object."
        '"objFolderInhalt.DateCreated               Returns creation date and time of the specified file or folder."
        '"objFolderInhalt.DateLastAccessed          Returns date and time the specified file or folder was last accessed."
        '"objFolderInhalt.DateLastModified          Returns date and time the specified file or folder was last modified."
        '"objFolderInhalt.Drive                     Returns the drive letter of the drive on which the specified folder or file resides."
        '"objFolderInhalt.Name (kann gesetzt werden!)  Sets or returns the name of a specified file or folder."
        '"objFolderInhalt.ParentFolder              Returns the parent folder of the specified file or folder."
        '"objFolderInhalt.Path                      Returns the path for a specified file, folder, or drive."
        '"objFolderInhalt.ShortName                 Returns the short name used by programs that require the earlier 8.3 naming convention."
        '"objFolderInhalt.ShortPath                 Returns the short path used by programs that require the earlier 8.3 file naming convention."
        '"objFolderInhalt.Size (kann gesetzt werden!)  Sets or returns the size, in bytes, of a File or Folder object."
        '"objFolderInhalt.Type                      Returns information about the type of a file or folder." e.g. ".pdf-documents"

        gintArrDateiAnzahl = 0          'referenzvariable, die der Aufrufroutine zurückgegeben wird; das Array wird für die gefunden Objekte dann umdimensioniert.
        If blnAuchVerzeichnisse Then
            gintArrDateiAnzahl = objSFoI.Count                  'Anzahl der Files UND Verzeichnisse
        End If
        ' Index 0 stays empty. Example: 2 subfolders and 3 matching files fill indexes 1 to 5, and
        ' gintArrDateiAnzahl ends at 5.
        ReDim gstrArrDateiNamen(gintArrDateiAnzahl)                  'Initialisiere String-Array; Anzahl gefundener FileObjekte;
        Dim intF As Integer = 0


        If blnAuchVerzeichnisse Then                  'wenn man auch Ordner mitnehmen will
            For Each objSF In objSFoI    'alle Files der Stufe in die For-Schleife speisen
                intF += 1
                ReDim Preserve gstrArrDateiNamen(intF) 'Array muns zum schreiben  NACH vorne redimensioniert werden, sonst fehlt Eintrag nr.0!!!!
                gstrArrDateiNamen(intF) = objSF.Name
            Next
        End If

        '--------------------------- Liste die Datei-Objekte --------------------------------
        'strSuffix kann "*.dynatrack" oder ".dynatett" oder "" sein
        For Each objF In objFoI                  'nimm alle auf im Schleifenverfahren, eins nach dem anderen.
            If InStr(objF.Name, strSuffix) > 0 Or strSuffix = "" Then
                intF += 1
                ' The count starts at the folder count, so it equals the highest filled index.
                gintArrDateiAnzahl += 1
                ReDim Preserve gstrArrDateiNamen(intF)      'obj.name kann ziemlich lange sein...?
                gstrArrDateiNamen(intF) = objF.Name
            End If
        Next
        '-------------------------------------------

        Exit Sub
' On any error a message is shown and the array keeps whatever was filled so far.
FileCheckError:
        gvarMsgBoxAntwort = MsgBox("Fehler in Sub:" & Chr(13) & Chr(34) & "subLiesDateiFeld" & Chr(34) & Chr(13) & Chr(13) & Err.Description & Chr(13) & "Fehlernummer: " & Err.Number)
    End Sub

    ''' <summary>
    ''' True only when a debugger is attached, not just in a debug build.
    ''' </summary>
    Private Function fncblnEntwicklungsumgebung() As Boolean
        fncblnEntwicklungsumgebung = False
        If Debugger.IsAttached Then
            fncblnEntwicklungsumgebung = True
        Else
            fncblnEntwicklungsumgebung = False
        End If
    End Function

    ''' <summary>
    ''' Fills gblnAddOnBereitsInstalliert, gblnAddOnUpDate01BereitsInstalliert, gstrMSTSPath and
    ''' gblnMSTSFound. gstrMSTSPath is "" whenever gblnMSTSFound is False.
    ''' </summary>
    Sub subInstallationsStatusErmitteln()

        Dim objFSO = CreateObject("Scripting.FileSystemObject")

        '0. gstrAddOnPath ist der für die gefundene RouteVersion relevante Installationspfad zum root-Verzeichnis des Applikations-Objekts!! 

        Dim strgefundenerPfad As String = fncAddOnPathFromRegistry()

        'Install-Datei für gefundene neue Version installiert?
        If objFSO.FolderExists(strgefundenerPfad) And objFSO.FileExists(strgefundenerPfad & "ROUTES\" & gstrAddOnNameROUTE & "\" & gstrAddOnTRKDatei) Then
            gblnAddOnBereitsInstalliert = True
        Else
            gblnAddOnBereitsInstalliert = False
        End If

        '1a. install-Datei als "UpDate" Installierte Datei?
        If objFSO.FolderExists(strgefundenerPfad & "TRAINS\TRAINSET\BStE-BR74-8_Jm") Then                'liefert True oder False
            ' Only ever set to True here. It keeps the False from its declaration when the folder
            ' is missing.
            gblnAddOnUpDate01BereitsInstalliert = True
        End If

        'hier noch MSTS Basis-Pfad (nach der neuen Registry festlegen):
        gstrMSTSPath = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\" & "Microsoft Games\Train Simulator" & "\"

        '2. neuen Pfad für MSTS erzeugen und mit dem aus der Registry vergleichen
        Dim strRegistryPfad As String = fncMSTSPathFromRegistry() & "\"
        ' The registry path replaces the Program Files default only when its folder and train.exe
        ' both exist.
        If objFSO.FolderExists(strRegistryPfad) And objFSO.FileExists(strRegistryPfad & "train.exe") Then gstrMSTSPath = strRegistryPfad  'Registry-Entry check, kein Path. aber installer Path check.

        ' In a single-line If, both statements after Else belong to it. The path is cleared only
        ' when train.exe isn't found.
        If objFSO.FolderExists(gstrMSTSPath) And objFSO.FileExists(gstrMSTSPath & "train.exe") Then gblnMSTSFound = True Else gblnMSTSFound = False : gstrMSTSPath = "" 'definitiv gelten StandardPath "gblnMSTSFound = True" MSTS-Path unter programme(x86)!

    End Sub

    ''' <summary>
    ''' Returns "X:\" for the first ready removable drive labelled USEDOM1920, or "" when there is
    ''' none. With no drives at all the program ends.
    ''' </summary>
    Public Function gfncstrUSBStickGefunden(ByRef strSerialNumber As Object) As Object       'Gib's den USB-Stick: "Z:\", mal sehn...
        'Wenn ja, dann kann Routine verlassen werden (und noch andere variablen und Informationen in der Routine per Referenz füllen
        On Error GoTo errexit                       'für allegemeine Fehler

        gfncstrUSBStickGefunden = ""
        '1. Laufwerke ermitteln: " A:\" - "Z:\" strings in string-Array einsetzen (DriveCounter - 1)

        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        Dim objDrive As System.IO.DriveInfo
        Dim strDrive() As String = Nothing
        Dim intIndex As Integer

        '------------------- Wenn es keine Laufwerke gibt, gleich rausgehen !!! ------------------        (Kein Laufwerk kann nicht sein!!)
        If Environment.GetLogicalDrives.Count = 0 Then 'Wenn es keine Laufwerke gibt, gleich rausgehen
            If UCase(gstrAddOnSprache) = "DE" Then
                gvarMsgBoxAntwort = MsgBox("Dieses System hat keine erkennbaren Laufwerke! Kann daher den notwendigen USB-Stick nicht finden!", , "Keine Laufwerke gefunden!")
            Else
                gvarMsgBoxAntwort = MsgBox("Your system has no drives! Can't find the  USB stick!", , "No drives found!")
            End If
            End
        End If
        '------------------- Ende Kein Laufwerk per definitionem  ------------------ 
        '------------------ Array (String): "a:\", b:\"Y:\", "Z:\"

        ReDim Preserve strDrive(System.Environment.GetLogicalDrives.Count - 1)    'hier geht es schneller und sicher.

        For intIndex = 0 To UBound(strDrive)
            '---Aktuallisiert das Laufwerk in das String-Array
            strDrive(intIndex) = Left(UCase(System.Environment.GetLogicalDrives()(intIndex)), 1)    'kein Doppelpunkt dabei!
            objDrive = My.Computer.FileSystem.GetDriveInfo(strDrive(intIndex))  'Testet das LW

            ' Only drives reported as Removable are checked. A stick that Windows reports as a
            ' fixed disk is not found.
            If objDrive.DriveType = IO.DriveType.Removable Then                               'überprüft das LW, ob es ein USB-Stick ist.
                If objDrive.IsReady Then                                                      ' Is a removable disk
                    '2. Kontrollieren, ob das Laufwerk das gewünschte "USEDOM1920" Disklabel hat:
                    If objDrive.VolumeLabel = "USEDOM1920" Then                            'und es ist die richtige Diskette für unser Programm
                        ' The serial goes back through the ByRef parameter
                        ' (gstrOBTEDEXStickSeriennummer in Main). It stays unchanged when no stick
                        ' matches.
                        strSerialNumber = Trim(GetDriveSerialNumber(objDrive.Name))                    'Seriennummer
                        gfncstrUSBStickGefunden = Left(objDrive.Name, 1)
                        Exit For                                    'alle Aktion getan, Stick gefunden und raus!
                    End If
                End If
            End If
        Next

        ' Length 1 means a letter was found. It becomes e.g. "E:\". An empty result means no
        ' stick.
        If Len(gfncstrUSBStickGefunden) = 1 Then
            gfncstrUSBStickGefunden = gfncstrUSBStickGefunden & ":\"
        End If

        Exit Function

' Resume Next continues after the failing statement, so one unreadable drive shows a message and
' the loop goes on with the next.
errexit:
        gvarMsgBoxAntwort = MsgBox(Err.Description)
        Resume Next
    End Function


    ''' <summary>
    ''' Returns the volume serial number as a string. It returns -1 when the drive isn't ready or
    ''' can't be read.
    ''' </summary>
    Public Function GetDriveSerialNumber(ByVal strPfad) As String
        On Error GoTo ErrHandler
        Dim mysn As Long
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        Dim x

        ' A single letter like "c" gets a colon so GetDriveName accepts it. "c:" and "c:\" pass
        ' unchanged.
        If Len(strPfad) < 2 Then strPfad = strPfad & ":"              '"c:" oder "c:\" und "c" sind möglich...
        x = objFSO.GetDrive(objFSO.GetDriveName(strPfad))
        If x.IsReady Then
            mysn = x.SerialNumber
        Else
            mysn = -1
        End If
        GetDriveSerialNumber = mysn
        Exit Function

ErrHandler:
        gvarMsgBoxAntwort = MsgBox("Seriennummer nicht ermittelbar!")
        GetDriveSerialNumber = -1
    End Function

    ''' <summary>
    ''' Returns True only when the encoded stick serial appears as UTF-16 text within the scanned
    ''' byte range of the given exe. A missing file ends the program instead of returning.
    ''' </summary>
    Public Function gfncblnOBTEDEXStartExeSeriennummer(strOBTEDEXStartExeDatei) As Boolean            'prüft, ob meine Stick-Seriennummer gesetzt 
        On Error GoTo errexit                           'für allegemeine Fehler
        '----------------------------------------------------------------
        'Prüft, ob die crypt-lesbare Seriennummer in der Datei persisent ist
        '----------------------------------------------------------------

        Dim blnStringSucheErfolg As Boolean = False         'Default-Rückgabewert, bei erfolg: True!
        Dim blnEndeLesen As Boolean
        Dim objCrypt As New class_rss_crypt                             'class-Klasse
        Dim blnchk As Boolean
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        Dim lngSpeicherZeiger As Long
        Dim bytSpeicherZeiger() As Byte
        Dim i As Integer, intKurz As Integer
        ReDim bytSpeicherZeiger(48)
        Dim dblNbyte As Double
        gstrOBTEDEXStickSeriennummerCryptCharNull = ""
        ' Puts a zero after every character, which is how an ASCII string looks in UTF-16
        ' little-endian inside the exe. gstrOBTEDEXStickSeriennummerCrypt must already be set from
        ' Main before this runs.
        For i = 1 To Len(gstrOBTEDEXStickSeriennummerCrypt)
            gstrOBTEDEXStickSeriennummerCryptCharNull = gstrOBTEDEXStickSeriennummerCryptCharNull & Mid(gstrOBTEDEXStickSeriennummerCrypt, i, 1) & Chr(0)   'fügt nach jedem Buchstaben, der Zahl oder dem Satzzeichen ein 0 hinzu!
        Next
        If Not objFSO.FileExists(strOBTEDEXStartExeDatei) Then
            If UCase(gstrAddOnSprache) = "DE" Then
                gvarMsgBoxAntwort = MsgBox("Kann die originale OBTEDEX-Start.exe auf dem USB-Stick nicht finden!", , "Datei nicht gefunden!")
            Else
                gvarMsgBoxAntwort = MsgBox("Can't find the original OBTEDEX-Start.exe on USB-Stick!", , "File not found!")
            End If
            End
        End If

        ' File number 1 is fixed. It is closed at 563 on the normal path.
        FileOpen(1, strOBTEDEXStartExeDatei, OpenMode.Binary, OpenAccess.Read)
        blnchk = False
        ' Tries every start position from dblAbWelchemByte to 1.5 times that value (200000 to
        ' 300000, i.e. 100001 positions). Each try reads a fresh 48-byte window. The first full
        ' match ends the search.
        For lngSpeicherZeiger = dblAbWelchemByte To dblAbWelchemByte * 1.5    'von wo ist es  bis wo ist es
            For i = 1 To 48
                ' FileGet positions are 1-based, so byte i of the window comes from file position
                ' lngSpeicherZeiger + i - 1. Index 0 of bytSpeicherZeiger is never used.
                FileGet(1, bytSpeicherZeiger(i), lngSpeicherZeiger + (i - 1))     'lies ab lngSpeicherZeiger + Filestelle = (0-n) 48 Byte aus
            Next
            blnEndeLesen = False                    'indikator, ob es nun komplett gleich war. sonst weitergehen mit suchen...
            ' Only the odd bytes 1, 3, …, 47 are compared, which are the encoded characters; the
            ' zero bytes between them are never checked. Example: an encoded serial "abc" becomes
            ' "a\0b\0c\0" (length 6), so bytes 1, 3 and 5 are compared and the loop stops at 7. At
            ' most 24 characters are ever compared. An empty encoded serial exits before any
            ' compare, so it never matches.
            For intKurz = 1 To 47 Step 2         'jedes 2. Byte kurzlesen und schnell vergleichen.
                If intKurz > (Len(gstrOBTEDEXStickSeriennummerCryptCharNull)) Then Exit For     '48 ist 47 +1 wegen "+2" verarbeitung!
                If bytSpeicherZeiger(intKurz) = Asc(Mid(gstrOBTEDEXStickSeriennummerCryptCharNull, intKurz, 1)) Then
                    blnEndeLesen = True
                Else
                    blnEndeLesen = False
                    Exit For                                                        'breche bei kleinstem fehler ab!
                End If
            Next
            If blnEndeLesen = True Then             'nur wenn es ganz TRUE ist.
                ' Records where the match starts.
                dblNbyte = lngSpeicherZeiger
                Exit For
            End If
        Next
        FileClose(1)
        If blnEndeLesen = True Then
            blnchk = True           'wenn Seriennummer lesbar!
        Else
            blnchk = False
        End If

        gfncblnOBTEDEXStartExeSeriennummer = blnchk
        Exit Function

errexit:
        gvarMsgBoxAntwort = MsgBox(Err.Description)
        Resume Next
    End Function

End Module
