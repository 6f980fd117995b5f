''' <summary>
''' Main window of a launcher that prepares an installed route add-on and then starts it in
''' Microsoft Train Simulator, its editor or Open Rails. The option check boxes write short strings
''' into shared globals. Before every start, subOptionenToRegistry normalizes and saves these
''' values. subOptionenAusfuehren then applies them by copying one of two prepared file variants
''' over the active files, and only after that is the simulator launched. On load, subStart checks
''' the add-on and simulator paths and copies the saved options into the boxes.
''' </summary>
Public Class frmHaupt
    Public gTimeEndeButton
    ''' <summary>
    ''' Error context is staged here before a risky step. The ProcError handlers of subStart,
    ''' subMSTSAufruf and subORAufruf show this text and title, so each one must be set before the
    ''' call it describes.
    ''' </summary>
    Private mstrFehlerText As String
    Private mintFehlerButton As Integer
    Private mstrFehlerTitel As String
    Private assem As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
    Private assemName As System.Reflection.AssemblyName = assem.GetName()

    ''' <summary>
    ''' This handler is bound to Click, not CheckedChanged, so only user interaction updates the
    ''' global. Setting Checked in subStart leaves gstrAddOnAlwaysClose as it was stored.
    ''' </summary>
    Private Sub chkAlwaysClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlwaysClose.Click
        If chkAlwaysClose.Checked = True Then
            gstrAddOnAlwaysClose = "EIN"
        Else
            gstrAddOnAlwaysClose = "AUS"
        End If
    End Sub

    ''' <summary>
    ''' Same Click binding as chkAlwaysClose. A checked box stores "EIN" and an unchecked box stores
    ''' "AUS"; subMSTSAufruf adds "-vm:w" to the simulator arguments for "EIN".
    ''' </summary>
    Private Sub chkFensterModus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFensterModus.Click
        If chkFensterModus.Checked = True Then
            gstrAddOnFensterModus = "EIN"
        Else
            gstrAddOnFensterModus = "AUS"
        End If
    End Sub

    ''' <summary>
    ''' This handler is bound to CheckedChanged, so it also runs when imgWinter toggles the box or
    ''' when subStart sets Checked. Checked means "WINTER", unchecked means "SOMMER".
    ''' </summary>
    Private Sub chkSeasonSound_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSeasonSound.CheckedChanged
        If chkSeasonSound.Checked = True Then
            gstrAddOnSeasonSound = "WINTER"
        Else
            gstrAddOnSeasonSound = "SOMMER"
        End If
    End Sub
    ''' <summary>
    ''' Clicking the picture only flips the box. The resulting CheckedChanged event, not this sub,
    ''' updates gstrAddOnSeasonSound.
    ''' </summary>
    Private Sub imgWinter_Click() Handles imgWinter.Click
        If chkSeasonSound.Checked = True Then
            chkSeasonSound.CheckState = CheckState.Unchecked
        Else
            chkSeasonSound.CheckState = CheckState.Checked
        End If
    End Sub

    ''' <summary>
    ''' "EIN" makes subOptionenAusfuehren copy the NOLC sound set instead of the LC set.
    ''' </summary>
    Private Sub chkNoLevelCrossSound_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNoLevelCrossSound.CheckedChanged
        If chkNoLevelCrossSound.Checked = True Then
            gstrAddOnNoLevelCrossSound = "EIN"
        Else
            gstrAddOnNoLevelCrossSound = "AUS"
        End If
    End Sub
    ''' <summary>
    ''' Picture counterpart of chkNoLevelCrossSound. The global follows through the box's
    ''' CheckedChanged handler.
    ''' </summary>
    Private Sub imgSchranke_Click() Handles imgSchranke.Click
        If chkNoLevelCrossSound.Checked = True Then
            chkNoLevelCrossSound.CheckState = CheckState.Unchecked
        Else
            chkNoLevelCrossSound.CheckState = CheckState.Checked
        End If
    End Sub

    ''' <summary>
    ''' "EIN" here makes msubKILoksKopieren pick the KI-OR files even for a Microsoft Train
    ''' Simulator start.
    ''' </summary>
    Private Sub chkWheelsToSlow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWheelsToSlow.CheckedChanged
        If chkWheelsToSlow.Checked = True Then
            gstrAddOnWheelsToSlow = "EIN"
        Else
            gstrAddOnWheelsToSlow = "AUS"
        End If
    End Sub
    ''' <summary>
    ''' Toggles chkWheelsToSlow so that its CheckedChanged handler records the new value.
    ''' </summary>
    Private Sub imgRad_Click() Handles imgRad.Click
        If chkWheelsToSlow.Checked = True Then
            chkWheelsToSlow.CheckState = CheckState.Unchecked
        Else
            chkWheelsToSlow.CheckState = CheckState.Checked
        End If
    End Sub

    ''' <summary>
    ''' "EIN" selects the SigLight_jm.ace from the Aus folder when the options are applied.
    ''' </summary>
    Private Sub chkSigLightsOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSigLightsOff.CheckedChanged
        If chkSigLightsOff.Checked = True Then
            gstrAddOnSigLightsOff = "EIN"
        Else
            gstrAddOnSigLightsOff = "AUS"
        End If
    End Sub
    ''' <summary>
    ''' Toggles chkSigLightsOff. The global follows through CheckedChanged.
    ''' </summary>
    Private Sub imgSignal_Click() Handles imgSignal.Click
        If chkSigLightsOff.Checked = True Then
            chkSigLightsOff.CheckState = CheckState.Unchecked
        Else
            chkSigLightsOff.CheckState = CheckState.Checked
        End If
    End Sub
    ''' <summary>
    ''' Forces each option into one of its two allowed values and saves all settings in a single
    ''' gfncWriteDataToRegistry call. It runs before every launch and from Form_Terminate.
    ''' </summary>
    Private Sub subOptionenToRegistry()
        ' The fallback differs per option. Any value other than "WINTER" becomes "SOMMER". Any
        ' value other than "AUS" for gstrAddOnFensterModus becomes "EIN". The other four options
        ' fall back to "AUS". An empty value therefore ends up as "SOMMER", "EIN" and "AUS"
        ' respectively.
        If gstrAddOnSeasonSound <> "WINTER" Then
            gstrAddOnSeasonSound = "SOMMER"
        End If
        If gstrAddOnFensterModus <> "AUS" Then
            gstrAddOnFensterModus = "EIN"
        End If
        If gstrAddOnNoLevelCrossSound <> "EIN" Then
            gstrAddOnNoLevelCrossSound = "AUS"
        End If
        If gstrAddOnAlwaysClose <> "EIN" Then
            gstrAddOnAlwaysClose = "AUS"
        End If
        If gstrAddOnWheelsToSlow <> "EIN" Then
            gstrAddOnWheelsToSlow = "AUS"
        End If
        If gstrAddOnSigLightsOff <> "EIN" Then
            gstrAddOnSigLightsOff = "AUS"
        End If
        ' The argument order is fixed by gfncWriteDataToRegistry. The paths, file counts and the
        ' last activity index are passed through unchanged, while most option strings are
        ' upper-cased first.
        gfncWriteDataToRegistry(gstrAddOnPath, UCase(gstrAddOnSeasonSound), UCase(gstrAddOnNoLevelCrossSound), gstrAddOnOpenRailsPath, UCase(gstrAddOnFensterModus), UCase(gstrAddOnAlwaysClose), UCase(gstrAddOnSprache), UCase(gstrAddOnWheelsToSlow), gstrMSTSPath, gstrRegRootFileAnzahl, gstrRegROUTESFileAnzahl, gstrRegTRAINS_TRAINSETFileAnzahl, gstrRegTRAINS_CONSISTSFileAnzahl, gstrRegACTIVITIESFileAnzahl, gstrAddOnSigLightsOff, gstrIndexLastORAct)
    End Sub
    ''' <summary>
    ''' Opens the configuration dialog only when the window enumeration counts no simulator
    ''' instance. Otherwise it shows a message in the current language and changes nothing.
    ''' </summary>
    Private Sub cmdKonfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKonfig.Click
        ' The counter is reset first, so the test below sees only what this enumeration counted.
        gintTrainInstanzenZaehler = 0
        Dim lngLParam As Long
        EnumWindows(AddressOf fEnumWindowsCallBack, lngLParam)
        If gintTrainInstanzenZaehler = 0 Then
            gblnAddOnBereitsInstalliert = True
            frmConfig.ShowDialog(Me)
        Else
            If UCase(gstrAddOnSprache) = "DE" Then
                gvarMsgBoxAntwort = MsgBox("Konfiguration zur Zeit nicht möglich!" & Chr(13) & Chr(10) & "Beenden Sie zunächst Microsoft Train Simulator!", Title:="Microsoft Train Simulator verhindert Konfiguration!")
            Else
                gvarMsgBoxAntwort = MsgBox("Configuration not possible at this moment!" & Chr(13) & Chr(10) & "Finish Microsoft Train Simulator first!", Title:="Microsoft Train Simulator disables Configuration!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' All three start buttons share one order: set gblnEditor, save the options, copy the option
    ''' files, launch. False makes msubKILoksKopieren use the KI-MSTS files unless
    ''' gstrAddOnWheelsToSlow is "EIN".
    ''' </summary>
    Private Sub cmdMSTSEditorStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMSTSEditorStart.Click
        gblnEditor = True
        subOptionenToRegistry()
        subOptionenAusfuehren(False)
        subMSTSAufruf()
    End Sub

    Private Sub cmdMSTSStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMSTSStart.Click
        gblnEditor = False
        subOptionenToRegistry()
        subOptionenAusfuehren(False)
        subMSTSAufruf()
    End Sub
    ''' <summary>
    ''' True selects the KI-OR locomotive files regardless of gstrAddOnWheelsToSlow. subORAufruf
    ''' then asks for the activity to run.
    ''' </summary>
    Private Sub cmdORStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdORStart.Click
        gblnEditor = False
        subOptionenToRegistry()
        subOptionenAusfuehren(True)
        subORAufruf()
    End Sub
    ''' <summary>
    ''' For each TRAINS\TRAINSET subfolder whose name starts with "BSTE" in any case, copies either
    ''' its KI-OR or its KI-MSTS files into the locomotive folder. The copy happens only when both
    ''' variant folders exist.
    ''' </summary>
    Private Sub msubKILoksKopieren(ByVal blnOpenRails)
        Dim oFSO, oDir, oFolder, oSubFolders, strLokPfad
        Dim lngSubFolderAnzahl As Integer, i As Integer
        Dim arrKI() As String
        oFSO = CreateObject("Scripting.FileSystemObject")

        If oFSO.FolderExists(gstrAddOnPath & "TRAINS\TRAINSET\") Then
            oFolder = oFSO.GetFolder(gstrAddOnPath & "TRAINS\TRAINSET\")
            oSubFolders = oFolder.subfolders
            lngSubFolderAnzahl = 0
            For Each oDir In oSubFolders
                lngSubFolderAnzahl = lngSubFolderAnzahl + 1
                ' arrKI is filled from index 1 and grows by one slot per subfolder, so its upper
                ' bound equals the folder count. Folders that do not match leave their slot empty.
                ' With subfolders "BStE-BR74-8_Jm" and "Other", arrKI(1) is "BStE-BR74-8_Jm" and
                ' arrKI(2) stays Nothing.
                ReDim Preserve arrKI(lngSubFolderAnzahl)
                ' Only the first four characters are compared, after upper-casing.
                If Strings.Left(UCase(oDir.name), 4) = "BSTE" Then
                    arrKI(lngSubFolderAnzahl) = oDir.Name
                End If
            Next
            ' With no subfolders the count stays 0 and no copy runs.
            If lngSubFolderAnzahl > 0 Then
                For i = 1 To lngSubFolderAnzahl
                    ' For an empty slot, strLokPfad is the TRAINSET folder itself, so the KI-MSTS
                    ' and KI-OR checks run against that folder.
                    strLokPfad = gstrAddOnPath & "TRAINS\TRAINSET\" & arrKI(i)
                    If oFSO.folderexists(strLokPfad & "\KI-MSTS\") And oFSO.folderexists(strLokPfad & "\KI-OR\") Then
                        ' An Open Rails launch, or wheel correction set to "EIN", uses KI-OR. Only
                        ' a Microsoft Train Simulator launch with the correction off uses KI-MSTS.
                        If blnOpenRails Or gstrAddOnWheelsToSlow = "EIN" Then
                            subCopyOptionFiles(strLokPfad & "\KI-OR\*.*", strLokPfad)
                        Else
                            subCopyOptionFiles(strLokPfad & "\KI-MSTS\*.*", strLokPfad)
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies each option by copying the matching variant over the live files of the route. Each
    ''' option has one branch per value. The season set is copied before the level-crossing set and
    ''' both target SOUND\, so a file present in both variant sets ends up with the level-crossing
    ''' version.
    ''' </summary>
    Private Sub subOptionenAusfuehren(ByVal blnOpenRails As Boolean)
        ' The comparisons use UCase, so the stored case does not matter here.
        If UCase(gstrAddOnSeasonSound) = "WINTER" Then
            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\SOUND\WINTER\*.*", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\SOUND\")
        Else
            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\SOUND\SOMMER\*.*", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\SOUND\")
        End If

        If UCase(gstrAddOnNoLevelCrossSound) = "EIN" Then
            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\SOUND\NOLC\*.*", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\SOUND\")
        Else
            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\SOUND\LC\*.*", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\SOUND\")
        End If

        ' The locomotive variants are applied between the sound and signal copies and are the only
        ' step that depends on blnOpenRails.
        msubKILoksKopieren(blnOpenRails)

        ' Only the single file SigLight_jm.ace is swapped into TEXTURES\.
        If UCase(gstrAddOnSigLightsOff) = "EIN" Then
            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\SigLight\Aus\SigLight_jm.ace", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\TEXTURES\")
        Else
            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\SigLight\Ein\SigLight_jm.ace", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\TEXTURES\")
        End If

        ' Any language other than "DE" gets the EN activities, route texts and manuals.
        If UCase(gstrAddOnSprache) = "DE" Then
            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\ACTIVITIES\DE\*.*", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\ACTIVITIES\")

            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\DE\*.*", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\")

            ' The target here is a file name rather than a folder, so the copied manual is renamed
            ' to Manual.pdf. subCopyOptionFiles then checks the route folder as the target folder.
            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\Manual\Manual_deu.pdf", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\Manual.pdf")

            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\Manual\Manual_UpDate01_deu.pdf", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\Manual_UpDate01.pdf")
        Else
            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\ACTIVITIES\EN\*.*", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\ACTIVITIES\")

            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\EN\*.*", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\")

            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\Manual\Manual_eng.pdf", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\Manual.pdf")

            subCopyOptionFiles(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\Manual\Manual_UpDate01_eng.pdf", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\Manual_UpDate01.pdf")
        End If
    End Sub
    ''' <summary>
    ''' Copies only when the folder part of both source and target exists. The folder part is
    ''' everything up to and including the last backslash; for "...\SOUND\WINTER\*.*" it is
    ''' "...\SOUND\WINTER\".
    ''' </summary>
    Private Sub subCopyOptionFiles(ByVal strQuellFile, ByVal strZielFile)
        Dim oFSO
        ' Any error from the copy, such as a source that cannot be found, resumes at the next
        ' statement. A failed copy is therefore silent, and the caller goes on with the next
        ' option.
        On Error GoTo ProcError
        oFSO = CreateObject("Scripting.FileSystemObject")
        If oFSO.FolderExists(Strings.Left(strQuellFile, InStrRev(strQuellFile, "\"))) And oFSO.FolderExists(Strings.Left(strZielFile, InStrRev(strZielFile, "\"))) Then
            ' FileSystemObject.CopyFile overwrites existing targets by default, which is what lets
            ' a variant replace the active file.
            oFSO.CopyFile(strQuellFile, strZielFile)
        End If

ProcExit:
        Exit Sub
ProcError:
        Resume Next
    End Sub
    ''' <summary>
    ''' Quitting goes through Form_Terminate, which saves the options before ending.
    ''' </summary>
    Private Sub cmdEnde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnde.Click
        Form_Terminate()
    End Sub

    ''' <summary>
    ''' Closing the window saves the options as well. Form_Terminate ends the process with End from
    ''' inside this event.
    ''' </summary>
    Private Sub frmHaupt_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Form_Terminate()
    End Sub

    ''' <summary>
    ''' The stored colors are OLE color values converted with ColorTranslator.FromOle. The
    ''' configuration, quit and manual buttons keep the system control color.
    ''' </summary>
    Private Sub frmHaupt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(gclrbackFarbe)

        lblWarnung.BackColor = System.Drawing.ColorTranslator.FromOle(gclrbackFarbe)
        chkAlwaysClose.BackColor = System.Drawing.ColorTranslator.FromOle(gclrbackFarbe)

        fraStart.BackColor = System.Drawing.ColorTranslator.FromOle(gclrbackFarbe)
        chkFensterModus.BackColor = System.Drawing.ColorTranslator.FromOle(gclrbackFarbe)

        cmdMSTSStart.BackColor = System.Drawing.ColorTranslator.FromOle(gclrFarbeMSTS)
        cmdORStart.BackColor = System.Drawing.ColorTranslator.FromOle(gclrFarbeORTS)
        cmdMSTSEditorStart.BackColor = System.Drawing.ColorTranslator.FromOle(gclrFarbeMSTS)

        cmdKonfig.BackColor = System.Drawing.SystemColors.Control
        cmdEnde.BackColor = System.Drawing.SystemColors.Control
        cmdManual.BackColor = System.Drawing.SystemColors.Control

        fraOptions.BackColor = System.Drawing.ColorTranslator.FromOle(gclrbackFarbe)

        chkSeasonSound.BackColor = System.Drawing.ColorTranslator.FromOle(gclrbackFarbe)
        chkNoLevelCrossSound.BackColor = System.Drawing.ColorTranslator.FromOle(gclrbackFarbe)
        chkWheelsToSlow.BackColor = System.Drawing.ColorTranslator.FromOle(gclrbackFarbe)
        chkSigLightsOff.BackColor = System.Drawing.ColorTranslator.FromOle(gclrbackFarbe)

        lblCopyRight.BackColor = System.Drawing.ColorTranslator.FromOle(gclrbackFarbe)

        Me.Text = gstrFrmHauptText
        lblCopyRight.Text = "p_circle© " & gstrCopyRight
        ' The form is shown, captioned and repainted before subStart runs, so any path prompts and
        ' message boxes appear over a visible, labeled window.
        Me.Show()
        subCaptionsHauptForm()
        Me.Refresh()
        subStart()
    End Sub
    ''' <summary>
    ''' Sets captions and tooltips for "DE", or in English for any other value. It then enables the
    ''' simulator controls and sets the manual button according to files in the add-on folder.
    ''' subStart calls it again once a new add-on path is accepted.
    ''' </summary>
    Public Sub subCaptionsHauptForm()
        Dim oFSO
        Dim strSignal As String, strWinter As String, strSchranke As String, strRad As String
        oFSO = CreateObject("Scripting.FileSystemObject")
        If UCase(gstrAddOnSprache) = "DE" Then
            fraStart.Text = "Starte " & Chr(34) & gstrAddOnName & Chr(34) & " mit..."
            ' The position of chkAlwaysClose differs per language: 308 for the German text and 335
            ' for the English one.
            chkAlwaysClose.Left = 308
            chkAlwaysClose.Text = "automatisch schließen"
            ToolTip1.SetToolTip(chkAlwaysClose, " Nach Aufruf des Simulators werde ich immer geschlossen ")

            ToolTip1.SetToolTip(cmdMSTSStart, " Starte " & Chr(34) & gstrAddOnName & Chr(34) & " mit Microsoft Train Simulator ")
            ToolTip1.SetToolTip(cmdORStart, " Starte " & Chr(34) & gstrAddOnName & Chr(34) & " mit Open Rails ")
            chkFensterModus.Text = "Fenstermodus"
            ToolTip1.SetToolTip(chkFensterModus, " " & Chr(34) & gstrAddOnName & Chr(34) & " im Fenstermodus ausführen ")
            ToolTip1.SetToolTip(cmdMSTSEditorStart, " Starte " & Chr(34) & gstrAddOnName & Chr(34) & " mit Microsofts Editor & Tools ")

            fraOptions.Text = "Optionen"
            chkSeasonSound.Text = "Winter Atmo"

            strWinter = " Die Geräuschumgebung entspricht Winter bzw. Nacht / Vogelzwitschern wird abgeschaltet "
            ToolTip1.SetToolTip(chkSeasonSound, strWinter)

            chkNoLevelCrossSound.Text = "Bahnübergänge stumm"
            strSchranke = " Das Glockenläuten an Bahnübergängen wird abgeschaltet "
            ToolTip1.SetToolTip(chkNoLevelCrossSound, strSchranke)

            chkWheelsToSlow.Text = "Langsam drehende KI-Dampflokräder korrigieren"
            strRad = " Korrigiere zu langsam rotierende Räder von KI-Dampflokomotiven für manche MSTS-Versionen "
            ToolTip1.SetToolTip(chkWheelsToSlow, strRad)

            chkSigLightsOff.Text = "Signallichter aus"
            strSignal = " Lichter an den Signalen sind aus, entsprechend Tagesbetrieb "
            ToolTip1.SetToolTip(chkSigLightsOff, strSignal)
            cmdKonfig.Text = "Einstellungen"
            ToolTip1.SetToolTip(cmdKonfig, " Konfiguriere " & Chr(34) & gstrAddOnName & Chr(34) & " ")
            cmdEnde.Text = "Ende"
            ToolTip1.SetToolTip(cmdEnde, " Schließe " & Chr(34) & gstrAddOnName & Chr(34) & " ")
        Else
            fraStart.Text = "Start " & Chr(34) & gstrAddOnName & Chr(34) & " with..."
            chkAlwaysClose.Left = 335
            chkAlwaysClose.Text = "Always close me"
            ToolTip1.SetToolTip(chkAlwaysClose, " Always close me after starting simulator ")

            ToolTip1.SetToolTip(cmdMSTSStart, " Start " & Chr(34) & gstrAddOnName & Chr(34) & " with Microsoft Train Simulator ")
            ToolTip1.SetToolTip(cmdORStart, " Start " & Chr(34) & gstrAddOnName & Chr(34) & " with Open Rails ")
            chkFensterModus.Text = "Window mode"
            ToolTip1.SetToolTip(chkFensterModus, " Start " & Chr(34) & gstrAddOnName & Chr(34) & " in window mode ")
            ToolTip1.SetToolTip(cmdMSTSEditorStart, " Start " & Chr(34) & gstrAddOnName & Chr(34) & " with Microsofts Editor & Tools ")

            fraOptions.Text = "Options"
            chkSeasonSound.Text = "Winter sound environment"
            strWinter = " Sound environment corresponds to winter or night / Bird chirping is not heard "
            ToolTip1.SetToolTip(chkSeasonSound, strWinter)

            chkNoLevelCrossSound.Text = "Level crossings mute"
            strSchranke = " The bells at level crossings are switched off "
            ToolTip1.SetToolTip(chkNoLevelCrossSound, strSchranke)

            chkWheelsToSlow.Text = "Correct slow moving AI steam locomotive wheels"
            strRad = " Correct slow rotating AI steam locomotive wheels for some MSTS versions "
            ToolTip1.SetToolTip(chkWheelsToSlow, strRad)

            chkSigLightsOff.Text = "Lights off at signals"
            strSignal = " Lights are off at signals, according to day operation "
            ToolTip1.SetToolTip(chkSigLightsOff, strSignal)
            cmdKonfig.Text = "Configuration"
            ToolTip1.SetToolTip(cmdKonfig, " Configure " & Chr(34) & gstrAddOnName & Chr(34) & " ")
            cmdEnde.Text = "Quit"
            ToolTip1.SetToolTip(cmdEnde, " Close " & Chr(34) & gstrAddOnName & Chr(34) & " ")
        End If
        ' The pictures share the tooltip texts of their check boxes, taken from whichever branch
        ' ran above.
        ToolTip1.SetToolTip(imgWinter, strWinter)
        ToolTip1.SetToolTip(imgSchranke, strSchranke)
        ToolTip1.SetToolTip(imgRad, strRad)
        ToolTip1.SetToolTip(imgSignal, strSignal)


        ' The simulator start button and the window-mode box are usable only when train.exe.lnk
        ' exists in the add-on folder, because subMSTSAufruf launches through that shortcut.
        If oFSO.FileExists(gstrAddOnPath & "train.exe.lnk") Then
            cmdMSTSStart.Enabled = True
            chkFensterModus.Enabled = True
            cmdMSTSEditorStart.Enabled = True
        Else
            cmdMSTSStart.Enabled = False
            chkFensterModus.Enabled = False
            cmdMSTSEditorStart.Enabled = False
        End If
        ' False only sets the manual button's visibility; nothing is opened.
        subManual(False)
    End Sub
    ''' <summary>
    ''' Start-up check run from frmHaupt_Load. It resolves a valid add-on path, copies the saved
    ''' options into the check boxes, finds the simulator folder, and ends the program if the add-on
    ''' is missing. Errors raised before On Error GoTo 0 show a message and resume at the next
    ''' statement.
    ''' </summary>
    Private Sub subStart()
        Dim oFSO
        Dim strRegistryPfad As String
        Dim strAktuellerPfad As String

        On Error GoTo ProcError
        oFSO = CreateObject("Scripting.FileSystemObject")

        If gstrWarnungText > "" Then
            lblWarnung.Text = gstrWarnungText
        End If

        gstrAddOnPathFromReg = ""
        ' The registry's add-on path is read separately. Below, it only decides whether the
        ' configuration dialog opens.
        gstrAddOnPathFromReg = fncAddOnPathFromRegistry()

        ' When the stored add-on folder is missing, the user picks folders until one contains the
        ' route's .trk file. The loop ends only when gvarMsgBoxAntwort is 1, which this code sets
        ' only on success. Answering No ends the program, and Yes repeats the choice.
        If Not oFSO.FolderExists(gstrAddOnPath) Then
            gvarMsgBoxAntwort = 0
            While Not gvarMsgBoxAntwort = 1
                strAktuellerPfad = gfncAddOnPfadWaehlen(gstrAddOnPath, "\ROUTES\" & gstrAddOnNameROUTE & "\" & gstrAddOnTRKDatei)
                If oFSO.FolderExists(strAktuellerPfad) And oFSO.FileExists(strAktuellerPfad & "ROUTES\" & gstrAddOnNameROUTE & "\" & gstrAddOnTRKDatei) Then
                    ' These flags record what the picked folder contains even when it is rejected
                    ' below. gblnAddOnUpDate01BereitsInstalliert depends on a single locomotive
                    ' folder.
                    gblnAddOnBereitsInstalliert = True
                Else
                    gblnAddOnBereitsInstalliert = False
                End If
                If oFSO.FolderExists(strAktuellerPfad & "TRAINS\TRAINSET\BStE-BR74-8_Jm") Then
                    gblnAddOnUpDate01BereitsInstalliert = True
                Else
                    gblnAddOnUpDate01BereitsInstalliert = False
                End If
                ' Only this check decides whether the folder is accepted.
                If oFSO.FileExists(strAktuellerPfad & "\ROUTES\" & gstrAddOnNameROUTE & "\" & gstrAddOnTRKDatei) Then
                    gstrAddOnPath = strAktuellerPfad
                    gvarMsgBoxAntwort = 1
                    ' The captions are rebuilt because the train.exe.lnk check and the manual
                    ' button depend on gstrAddOnPath.
                    subCaptionsHauptForm()
                Else
                    If UCase(gstrAddOnSprache) = "DE" Then
                        gvarMsgBoxAntwort = MsgBox("Der Pfad sollte auf das Verzeichnis " & Chr(34) & "Usedom_in_den_1920ern" & Chr(34) & " verweisen." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Pfad erneut wählen?", _
                        vbYesNo, Title:="Der gewählte AddOn-Pfad ist leider falsch!")
                    Else
                        gvarMsgBoxAntwort = MsgBox("The path should point to folder " & Chr(34) & "Usedom_in_den_1920ern" & Chr(34) & "." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "New search for path?", _
                        vbYesNo, Title:="The chosen AddOn path is wrong!")
                    End If
                    If gvarMsgBoxAntwort = vbNo Then
                        End
                    End If
                End If
            End While
        End If

        ' When the value changes, setting Checked raises CheckedChanged on the season,
        ' level-crossing, wheel and signal boxes, and their handlers rewrite the globals in their
        ' canonical form. chkFensterModus and chkAlwaysClose are bound to Click, so their globals
        ' keep the stored text.
        If UCase(gstrAddOnSeasonSound) = "WINTER" Then
            chkSeasonSound.Checked = True
        Else
            chkSeasonSound.Checked = False
        End If

        If UCase(gstrAddOnNoLevelCrossSound) = "EIN" Then
            chkNoLevelCrossSound.Checked = True
        Else
            chkNoLevelCrossSound.Checked = False
        End If

        If UCase(gstrAddOnFensterModus) = "EIN" Then
            chkFensterModus.Checked = True
        Else
            chkFensterModus.Checked = False
        End If

        If UCase(gstrAddOnAlwaysClose) = "EIN" Then
            chkAlwaysClose.Checked = True
        Else
            chkAlwaysClose.Checked = False
        End If

        ' A value whose upper case is not "DE" becomes "EN", while "de" is kept as it is. The
        ' captions were already set from the old value.
        If UCase(gstrAddOnSprache) <> "DE" Then
            gstrAddOnSprache = "EN"
        End If

        If UCase(gstrAddOnWheelsToSlow) = "EIN" Then
            chkWheelsToSlow.Checked = True
        Else
            chkWheelsToSlow.Checked = False
        End If

        If UCase(gstrAddOnSigLightsOff) = "EIN" Then
            chkSigLightsOff.Checked = True
        Else
            chkSigLightsOff.Checked = False
        End If

        ' A stored simulator path is kept only if it holds train.exe. Otherwise the registry path
        ' is tried, with a trailing backslash added. If neither works, gstrMSTSPath is cleared and
        ' gblnMSTSFound is False.
        If Not (oFSO.FolderExists(gstrMSTSPath) And oFSO.FileExists(gstrMSTSPath & "train.exe")) Then
            strRegistryPfad = fncMSTSPathFromRegistry() & "\"
            If oFSO.FolderExists(strRegistryPfad) And oFSO.FileExists(strRegistryPfad & "train.exe") Then
                gstrMSTSPath = strRegistryPfad
            End If
        End If
        If oFSO.FolderExists(gstrMSTSPath) And oFSO.FileExists(gstrMSTSPath & "train.exe") Then
            gblnMSTSFound = True
        Else
            gblnMSTSFound = False
            gstrMSTSPath = ""
        End If
        ' From here on, errors are no longer routed to ProcError.
        On Error GoTo 0
        ' When the path loop above did not run, this flag keeps the value it had before subStart.
        ' A False value ends the program after the message.
        If gblnAddOnBereitsInstalliert = False Then
            If UCase(gstrAddOnSprache) = "DE" Then
                gvarMsgBoxAntwort = MsgBox("Das AddOn " & Chr(34) & gstrAddOnOriginalName & Chr(34) & " ist nicht installiert!" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Das Programm wird nun beendet.", _
                Title:="AddOn nicht gefunden!")
            Else
                gvarMsgBoxAntwort = MsgBox("The addon " & Chr(34) & gstrAddOnOriginalName & Chr(34) & " is not installed!" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "The Program exits now.", _
                Title:="Addon not found!")
            End If
            End
        End If

        ' Opens the configuration dialog when the add-on is present, the registry's add-on folder
        ' exists and the BStE-BR74-8_Jm locomotive folder was not found. That last flag is set
        ' only inside the path loop.
        If gblnAddOnBereitsInstalliert And oFSO.FolderExists(gstrAddOnPathFromReg) And Not gblnAddOnUpDate01BereitsInstalliert Then
            subInstallation()
        End If

ProcExit:
        Exit Sub
ProcError:
        ' Shows any staged context first, then the generic error with the Err details. Resume Next
        ' continues with the statement after the one that failed.
        If Len(mstrFehlerText) > 0 Then
            gvarMsgBoxAntwort = MsgBox(mstrFehlerText, Title:=mstrFehlerTitel)
        End If
        gvarMsgBoxAntwort = MsgBox("Fehler in Sub:" & Chr(13) & Chr(34) & "subStart" & Chr(34) & Chr(13) & Chr(13) & Err.Description & Chr(13) & "Fehlernummer: " & Err.Number)
        Resume Next
    End Sub
    ''' <summary>
    ''' Launches the simulator or its editor through shortcuts in the add-on folder. It refuses when
    ''' a simulator window is already counted, clears the .trk read-only flag, disables the form,
    ''' patches the .trk, launches, waits, restores the byte and enables the form again.
    ''' mstrFehlerText and mstrFehlerTitel are restaged before ChDrive, ChDir and the launch, so
    ''' ProcError reports the step that failed.
    ''' </summary>
    Private Sub subMSTSAufruf()
        Dim oFSO, oControl
        Dim Timer1 As Double
        Dim Output As Long
        On Error GoTo ProcError
        oFSO = CreateObject("Scripting.FileSystemObject")
        ' Any nonzero window count counts as True here, so a second launch is refused.
        If fncCheckObTrainInTaskManager() Then
            If UCase(gstrAddOnSprache) = "DE" Then
                gvarMsgBoxAntwort = MsgBox("Train Simulator läuft bereits!", Title:=gstrAddOnName)
            Else
                gvarMsgBoxAntwort = MsgBox("Train Simulator is already running!", Title:=gstrAddOnName)
            End If
            Exit Sub
        End If
        If Not oFSO.FolderExists(gstrAddOnPath) Then
            If UCase(gstrAddOnSprache) = "DE" Then
                gvarMsgBoxAntwort = MsgBox(Chr(34) & gstrAddOnOriginalName & Chr(34) & " nicht gefunden!", vbOKOnly, Chr(34) & gstrAddOnOriginalName & Chr(34) & " korrekt installiert?")
            Else
                gvarMsgBoxAntwort = MsgBox(Chr(34) & gstrAddOnOriginalName & Chr(34) & " not found!", vbOKOnly, Chr(34) & gstrAddOnOriginalName & Chr(34) & " correct installed?")
            End If
            Exit Sub
        End If

        ' This text covers the .trk checks below and is German in both languages.
        mstrFehlerText = Chr(34) & gstrAddOnName & Chr(34) & " ist nicht korrekt installiert!"
        mintFehlerButton = 0
        mstrFehlerTitel = gstrAddOnNameROUTE & "-Strecke nicht korrekt installiert!"

        If oFSO.FileExists(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\" & gstrAddOnNameROUTE & ".trk") Then
            ' Attributes And vbReadOnly is nonzero when the read-only bit, value 1, is set.
            ' Subtracting 1 after that test clears only this bit; for example, 33 (archive 32 plus
            ' read-only 1) becomes 32.
            If oFSO.GetFile(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\" & gstrAddOnNameROUTE & ".trk").Attributes And vbReadOnly Then
                oFSO.GetFile(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\" & gstrAddOnNameROUTE & ".trk").Attributes = oFSO.GetFile(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\" & gstrAddOnNameROUTE & ".trk").Attributes - vbReadOnly
            End If
        Else
            ' A missing .trk stops here, before any file or control is changed.
            If UCase(gstrAddOnSprache) = "DE" Then
                gvarMsgBoxAntwort = MsgBox(Chr(34) & gstrAddOnName & Chr(34) & " ist nicht korrekt installiert?", vbOKOnly, "" & gstrAddOnName & Chr(34) & " korrekt installiert?")
            Else
                gvarMsgBoxAntwort = MsgBox(Chr(34) & gstrAddOnName & Chr(34) & " is not correct installed?", vbOKOnly, "" & gstrAddOnName & Chr(34) & " correct installed?")
            End If
            Exit Sub
        End If
        If UCase(gstrAddOnSprache) = "DE" Then
            mstrFehlerText = "Das in der Registry angegebene Laufwerk " & Chr(34) & UCase(Strings.Left(gstrAddOnPath, 3)) & Chr(34) & " existiert nicht!"
            mintFehlerButton = 0
            mstrFehlerTitel = "Laufwerk unbekannt!"
        Else
            mstrFehlerText = "The drive given by registry " & Chr(34) & UCase(Strings.Left(gstrAddOnPath, 3)) & Chr(34) & " doesn't exist!"
            mintFehlerButton = 0
            mstrFehlerTitel = "Drive unknown!"
        End If
        ' ChDrive uses the first letter of gstrAddOnPath. A missing drive raises an error that
        ' ProcError reports with the drive text staged just above.
        ChDrive(gstrAddOnPath)
        If UCase(gstrAddOnSprache) = "DE" Then
            mstrFehlerText = "Der in der Registry angegebene Pfad " & Chr(34) & gstrAddOnPath & Chr(34) & " existiert nicht!"
            mintFehlerButton = 0
            mstrFehlerTitel = "Pfad unbekannt!"
        Else
            mstrFehlerText = "The drive given by registry " & Chr(34) & gstrAddOnPath & Chr(34) & " doesn't exist!"
            mintFehlerButton = 0
            mstrFehlerTitel = "Drive unknown!"
        End If
        ' The working folder becomes the add-on folder before the shortcut is started.
        ChDir(gstrAddOnPath)
        'Gestartet wird die Verknüpfung "Microsoft Train Simulator"
        'Am Ende wird der originale Start wieder eingefügt

        If oFSO.FileExists(gstrAddOnPath & "train.exe.lnk") Then
            'Damit es zu keinem zweiten MSTS-Aufruf kommt, werden ab jetzt alle Eingabedialoge deaktiviert
            For Each oControl In Me.Controls
                oControl.Enabled = False
            Next
            ' Byte 43 (1-based, binary mode) of the route's .trk file is set to 48 before launch
            ' and set back to 79 below once a simulator window has been counted. The read-only
            ' attribute was cleared above so that both writes can open the file.
            FileOpen(1, gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\" & gstrAddOnNameROUTE & ".trk", OpenMode.Binary, OpenAccess.Write)
            FilePut(1, CByte(48), 43)
            FileClose(1)

            ' Timer gives the seconds since midnight. It is used here to measure the start-up time
            ' shown in txtEcho and on the console.
            Timer1 = Timer
            If UCase(gstrAddOnSprache) = "DE" Then
                mstrFehlerText = "Kann Microsoft Train Simulator nicht aufrufen! Möglicherweise ist die Berechtigungsstufe auf " & Chr(34) & "Programm als ein Administrator ausführen" & Chr(34) & " eingestellt. Entfernen Sie das entsprechende Options-Häkchen in den Eigenschaften des Simulators (rechte Maustaste) unter Kompatibilität."
                mintFehlerButton = 0
                mstrFehlerTitel = "Keine Adminrechte!"
            Else
                mstrFehlerText = "Can't execute Microsoft Train Simulator! Maybe Your authorization level is set to " & Chr(34) & "Execute program as administrator" & Chr(34) & ". Remove the appropriate option checkmark in the properties of Simulators (right mouse key) under compatibility."
                mintFehlerButton = 0
                mstrFehlerTitel = "No administrator access!"
            End If
            ' gblnEditor, set by the button that was clicked, picks the shortcut. Window mode adds
            ' "-vm:w" to the simulator arguments.
            If Not gblnEditor Then
                If UCase(gstrAddOnFensterModus) = "EIN" Then
                    Output = ShellExecute(0, "", gstrAddOnPath & "train.exe.lnk", "-timeacceleration -mem:512 -vm:w", "", 1)
                Else
                    Output = ShellExecute(0, "", gstrAddOnPath & "train.exe.lnk", "-timeacceleration -mem:512", "", 1)
                End If
            Else
                ' The editor starts through Launcher.exe.lnk. Its button is still enabled or
                ' disabled by the presence of train.exe.lnk in subCaptionsHauptForm.
                Output = ShellExecute(0, "", gstrAddOnPath & "Launcher.exe.lnk", "-runeditor", "", 1)
            End If
            ' Console output is only diagnostic; the user sees the times in txtEcho.
            Console.WriteLine("Zeit seit Train-Aufruf: " & Timer - Timer1)

            ' ShellExecute returns 32 or less when the start failed: the staged message is shown
            ' and no simulator window is waited for.
            If Output <= 32 Then
                gvarMsgBoxAntwort = MsgBox(mstrFehlerText, Title:=mstrFehlerTitel)
            Else
                If UCase(gstrAddOnSprache) = "DE" Then
                    subTextAusgabe("Train Simulator gestartet in " & Format(Timer - Timer1, "#0.00") & " Sekunden", True, True)
                Else
                    subTextAusgabe("Train Simulator started in " & Format(Timer - Timer1, "#0.00") & " Seconds", True, True)
                End If
                ' The timer restarts, so the second figure measures only the wait for the
                ' simulator window.
                Timer1 = Timer
                subWarteBisTrainInTaskManager()
                Console.WriteLine("Zeit bis zum Auftauchen im Taskmanager: " & Timer - Timer1)
                If UCase(gstrAddOnSprache) = "DE" Then
                    subTextAusgabe("Train Simulator bereit nach " & Format(Timer - Timer1, "#0.00") & " Sekunden", True, True)
                Else
                    subTextAusgabe("Train Simulator ready after " & Format(Timer - Timer1, "#0.00") & " Seconds", True, True)
                End If
            End If
            FileOpen(1, gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\" & gstrAddOnNameROUTE & ".trk", OpenMode.Binary, OpenAccess.Write)
            ' Restores the byte written before the launch. This only happens after
            ' subWarteBisTrainInTaskManager returns, so the simulator has up to 28 seconds of
            ' start-up with the value 48 in place.
            FilePut(1, CByte(79), 43)
            FileClose(1)
            'Damit die volle Funktionalität wieder zur Verfügung steht, werden ab jetzt alle Eingabedialoge aktiviert
            For Each oControl In Me.Controls
                oControl.Enabled = True
            Next
        End If

        ' A failed start (ShellExecute 32 or less) leaves the window open.
        If gstrAddOnAlwaysClose = "EIN" And Output > 32 Then
            ' Output starts at 0 and is set only by ShellExecute, so when train.exe.lnk is missing
            ' the window also stays open.
            Form_Terminate()
        End If

ProcExit:
        Exit Sub
ProcError:
        ' An error jumps here and the sub ends after the message; the remaining steps of the
        ' launch are not run. The .trk file is closed and the controls are enabled again.
        FileClose(1)
        For Each oControl In Me.Controls
            oControl.Enabled = True
        Next
        ' Shows whichever text was staged last, which is the one for the step that raised the
        ' error.
        gvarMsgBoxAntwort = MsgBox(mstrFehlerText, Title:=mstrFehlerTitel)

    End Sub
    ''' <summary>
    ''' Starts Open Rails. It first makes sure RunActivity.exe can be found, asking for and saving
    ''' its folder if needed. The user then picks an activity in frmAufgabenListe, and
    ''' RunActivity.exe runs with that file as its argument.
    ''' </summary>
    Private Sub subORAufruf()
        Dim oFSO
        Dim strStartPfad As String
        Dim Output As Long

        On Error GoTo ProcError
        oFSO = CreateObject("Scripting.FileSystemObject")
        If Not oFSO.FolderExists(gstrAddOnPath) Then
            If UCase(gstrAddOnSprache) = "DE" Then
                gvarMsgBoxAntwort = MsgBox(Chr(34) & gstrAddOnOriginalName & Chr(34) & " nicht gefunden!", vbOKOnly, Chr(34) & gstrAddOnOriginalName & Chr(34) & " korrekt installiert?")
            Else
                gvarMsgBoxAntwort = MsgBox(Chr(34) & gstrAddOnOriginalName & Chr(34) & " not found!", vbOKOnly, Chr(34) & gstrAddOnOriginalName & Chr(34) & " correct installed?")
            End If
            Exit Sub
        End If

        ' Paths are joined without a separator, so gstrAddOnOpenRailsPath and the folder returned
        ' from frmFolder must end with a backslash for this check to succeed.
        If Not oFSO.FileExists(gstrAddOnOpenRailsPath & "RunActivity.exe") Then
            ' The loop leaves through Exit While once a folder holding RunActivity.exe is chosen.
            ' It leaves through Exit Sub when the dialog is cancelled or the not-found message is
            ' cancelled. OK on that message repeats the choice.
            While True
                strStartPfad = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\"
                If UCase(gstrAddOnSprache) = "DE" Then
                    gfrmFolderText = " Wähle das Open Rails Verzeichnis, welches die Datei " & Chr(34) & "RunActivity.exe" & Chr(34) & " enthält."
                Else
                    gfrmFolderText = " Select Open Rails directory containing " & Chr(34) & "RunActivity.exe" & Chr(34) & "."
                End If
                ' These globals are set before frmFolder opens. The code then reads the result
                ' from gblnfrmFolderOK and gstrfrmFolder.
                gstrEnthalteneDatei = "RunActivity.exe"
                gstrfrmFolderTag = gstrEnthalteneDatei
                ' Each pass opens the dialog at the Program Files folder, not at the previous
                ' choice.
                frmFolder.drvLaufwerkListBox.Drive = strStartPfad
                frmFolder.Dir1.Path = strStartPfad
                frmFolder.ShowDialog(Me)
                If gblnfrmFolderOK = True Then
                    strStartPfad = gstrfrmFolder
                End If
                If Not gblnfrmFolderOK Then
                    Exit Sub
                End If
                If Not oFSO.FileExists(strStartPfad & gstrEnthalteneDatei) Then
                    If UCase(gstrAddOnSprache) = "DE" Then
                        gvarMsgBoxAntwort = MsgBox("Kann Open Rails im gewählten Verzeichnis nicht finden!", vbOKCancel, "Wo ist Open Rails?")
                    Else
                        gvarMsgBoxAntwort = MsgBox("Can't find Open Rails in selected folder!", vbOKCancel, "Where is Open Rails?")
                    End If
                    If gvarMsgBoxAntwort = vbOK Then
                        Continue While
                    End If
                    If UCase(gstrAddOnSprache) = "DE" Then
                        gvarMsgBoxAntwort = MsgBox("Start von Open Rails abgebrochen.", vbOKOnly, "Open Rails nicht gefunden!")
                    Else
                        gvarMsgBoxAntwort = MsgBox("Start of Open Rails canceled.", vbOKOnly, "Open Rails not found!")
                    End If
                    Exit Sub
                End If
                Exit While
            End While
            ' The found folder is stored and saved right away, so later starts skip the prompt
            ' while RunActivity.exe stays in place.
            gstrAddOnOpenRailsPath = strStartPfad
            gfncWriteDataToRegistry(gstrAddOnPath, UCase(gstrAddOnSeasonSound), UCase(gstrAddOnNoLevelCrossSound), gstrAddOnOpenRailsPath, UCase(gstrAddOnFensterModus), UCase(gstrAddOnAlwaysClose), UCase(gstrAddOnSprache), UCase(gstrAddOnWheelsToSlow), gstrMSTSPath, gstrRegRootFileAnzahl, gstrRegROUTESFileAnzahl, gstrRegTRAINS_TRAINSETFileAnzahl, gstrRegTRAINS_CONSISTSFileAnzahl, gstrRegACTIVITIESFileAnzahl, UCase(gstrAddOnSigLightsOff), gstrIndexLastORAct)
        End If
        If oFSO.FileExists(gstrAddOnOpenRailsPath & "RunActivity.exe") Then
            If oFSO.FolderExists(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\ACTIVITIES\") Then
                ' The launch runs only if gstrAufgabenDateiNameGewaehlt names an existing file in
                ' ACTIVITIES after the dialog closes. An empty name yields the folder path, for
                ' which FileExists is False.
                frmAufgabenListe.ShowDialog(Me)
                If oFSO.FileExists(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\ACTIVITIES\" & gstrAufgabenDateiNameGewaehlt) Then
                    ' The activity path is wrapped in double quotes, so spaces in the add-on path
                    ' stay part of one argument.
                    Output = ShellExecute(0, "Open", gstrAddOnOpenRailsPath & "RunActivity.exe", """" & gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\ACTIVITIES\" & gstrAufgabenDateiNameGewaehlt & """", "", 1)
                    ' The window closes here whatever ShellExecute returned.
                    If gstrAddOnAlwaysClose = "EIN" Then
                        Form_Terminate()
                    End If
                End If
            Else
                ' A missing ACTIVITIES folder is treated as an uninstalled add-on, and the program
                ' ends after the message.
                cmdORStart.Enabled = False
                If UCase(gstrAddOnSprache) = "DE" Then
                    gvarMsgBoxAntwort = MsgBox("Kein Activity-Verzeichnis gefunden!" & vbCrLf & vbCrLf & "Das Addon ist nicht (mehr) installiert. Das Programm wird nun beendet.", Title:="Activity-Verzeichnis nicht gefunden!")
                Else
                    gvarMsgBoxAntwort = MsgBox("Activity folder not found!" & vbCrLf & vbCrLf & "The addon is not (anymore) installed. The Program exits now.", Title:="Activity folder not found!")
                End If
                End
            End If
        End If
ProcExit:
        Exit Sub
ProcError:
        ' Shows whatever mstrFehlerText and mstrFehlerTitel last held. This sub stages none
        ' itself, so the text comes from an earlier launch attempt if any.
        gvarMsgBoxAntwort = MsgBox(mstrFehlerText, Title:=mstrFehlerTitel)

    End Sub
    ''' <summary>
    ''' Shows the configuration dialog modally over this form.
    ''' </summary>
    Private Sub subInstallation()
        frmConfig.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Polls the window count for up to 13 seconds until a simulator window is counted, then waits
    ''' a further 15 seconds in any case. Both waits are busy loops on the UI thread, so the form
    ''' does not respond meanwhile.
    ''' </summary>
    Private Sub subWarteBisTrainInTaskManager()
        Dim lngLParam As Long
        gintTrainInstanzenZaehler = 0
        Dim Timer1 As Double
        Timer1 = Timer

        ' Each pass resets the counter before EnumWindows, so counts do not add up across passes.
        While gintTrainInstanzenZaehler = 0 And Timer - Timer1 < 13
            gintTrainInstanzenZaehler = 0
            EnumWindows(AddressOf fEnumWindowsCallBack, lngLParam)
        End While
        Timer1 = Timer
        ' This empty loop is a fixed delay after the poll above ends.
        While Timer - Timer1 < 15

        End While
    End Sub
    ''' <summary>
    ''' Returns the count from a fresh enumeration. Callers use it in an If, where any nonzero count
    ''' is True.
    ''' </summary>
    Private Function fncCheckObTrainInTaskManager()
        gintTrainInstanzenZaehler = 0
        Dim lngLParam As Long
        EnumWindows(AddressOf fEnumWindowsCallBack, lngLParam)
        fncCheckObTrainInTaskManager = gintTrainInstanzenZaehler
    End Function
    ''' <summary>
    ''' Prepends text, so the newest entry is on top. With txtEcho holding "A", a call with "B" and
    ''' blnZeilenumbruch True gives "B", a line break, then "A". The timestamp is DateTime.Now
    ''' converted to a string with the current culture.
    ''' </summary>
    Private Sub subTextAusgabe(ByVal strText As Object, ByVal blnZeilenumbruch As Boolean, ByVal blnZeitStempel As Boolean)
        If blnZeitStempel Then
            strText = CType(DateTime.Now, String) & ": " & strText
        End If
        If blnZeilenumbruch Then
            txtEcho.Text = vbCrLf & txtEcho.Text
        End If
        txtEcho.Text = strText & txtEcho.Text
        ' Refresh repaints the box at once, since the caller keeps the UI thread busy while
        ' waiting for the simulator.
        txtEcho.Refresh()

    End Sub

    ''' <summary>
    ''' Quitting, closing the window and the always-close setting run through here. The options are
    ''' saved, then End stops the process at once without further form events.
    ''' </summary>
    Private Sub Form_Terminate()
        subOptionenToRegistry()
        End
    End Sub

    ''' <summary>
    ''' True opens the manual PDF with the program associated with that file type.
    ''' </summary>
    Private Sub cmdManual_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdManual.Click
        subManual(True)
    End Sub

    ''' <summary>
    ''' The manual button is visible only while Manual_UpDate01.pdf exists in the route folder. That
    ''' file is one of the copies subOptionenAusfuehren makes.
    ''' </summary>
    Private Sub subManual(ByVal blnOpenPDFManual As Boolean)
        Dim oFSO
        oFSO = CreateObject("Scripting.FileSystemObject")

        If oFSO.FileExists(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\Manual_UpDate01.pdf") Then
            cmdManual.Visible = True
            If blnOpenPDFManual Then
                ShellExecute(0, "Open", gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\Manual_UpDate01.pdf", "", "", 1)
            End If
        Else
            cmdManual.Visible = False
        End If
    End Sub

End Class
