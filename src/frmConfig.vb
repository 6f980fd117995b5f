Public Class frmConfig
    ''' <summary>
    ''' Close raises FormClosing, which cancels while lblAnzeige shows a progress text. It also
    ''' raises FormClosed, which may end the whole application rather than only this window.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, _
                               ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Asks before replacing the install path with gstrAddOnDefaultPath. DefaultButton2 preselects
    ''' No, so pressing Enter keeps the current path.
    ''' </summary>
    Private Sub cmdDefaultFolder_Click(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) Handles cmdDefaultFolder.Click
        If UCase(gstrAddOnSprache) = "DE" Then
            gvarMsgBoxAntwort = MsgBox("Standard-Verzeichnis einstellen: " & _
                               """" & gstrAddOnDefaultPath & """" & " ?", _
                               MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, _
                               "Standardpfad einstellen?")
        Else
            gvarMsgBoxAntwort = MsgBox("Reset to default folder " & _
                               """" & gstrAddOnDefaultPath & """" & " ?", _
                               MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, _
                               "Default folder reset?")
        End If
        ' Only Yes changes anything. The global and the text box are set together, so the box
        ' shows the same path that the install later copies into.
        If gvarMsgBoxAntwort = vbYes Then
            gstrAddOnPath = gstrAddOnDefaultPath
            txtInstDirectory.Text = gstrAddOnDefaultPath
        End If
        
    End Sub
    ''' <summary>
    ''' Lets the user pick the simulator folder and accepts it only if it contains train.exe,
    ''' reopening the picker after each failed choice until the user cancels. Once accepted, the
    ''' path goes into gstrMSTSPath and is saved at once to the registry together with every other
    ''' setting.
    ''' </summary>
    Private Sub cmdMSTSPath_Click(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) Handles cmdMSTSPath.Click
        Dim FSO
        Dim strPfadStd As String

        ' Late-bound Scripting.FileSystemObject. FileExists needs a full file path, so every
        ' folder tested here must end in a backslash before the file name is appended.
        FSO = CreateObject("Scripting.FileSystemObject")

        ' The same file name serves two purposes: it is the test applied to the chosen folder, and
        ' it is the tag that frmFolder receives through gstrfrmFolderTag.
        gstrEnthalteneDatei = "train.exe"

        Do
            ' The picker starts in the current folder if it still holds train.exe, otherwise in
            ' Program Files. The appended backslash makes both forms end in one, so for example
            ' "C:\Sim\" & "train.exe" gives "C:\Sim\train.exe".
            If FSO.FileExists(gstrMSTSPath & gstrEnthalteneDatei) Then
                strPfadStd = gstrMSTSPath
            Else
                strPfadStd = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\"
            End If

            gstrfrmFolderTag = gstrEnthalteneDatei

            If UCase(gstrAddOnSprache) = "DE" Then
                gfrmFolderText = "Wähle das MSTS-Verzeichnis."
            Else
                gfrmFolderText = "Select the MSTS directory."
            End If
            
            ' frmFolder is prepared through its public controls before it opens: the drive list
            ' and the directory list both start at strPfadStd. Text1_TextChanged is then called
            ' directly with this handler's sender and e, before the modal ShowDialog.
            frmFolder.drvLaufwerkListBox.Drive = strPfadStd
            frmFolder.Dir1.Path = strPfadStd
            frmFolder.Text1_TextChanged(sender, e)
            frmFolder.ShowDialog(Me)

            ' The picker reports back only through globals: gblnfrmFolderOK says whether the user
            ' confirmed, and gstrfrmFolder holds the chosen folder. A cancel leaves gstrMSTSPath
            ' and the registry untouched.
            If gblnfrmFolderOK = True Then
                strPfadStd = gstrfrmFolder
            End If

            If gblnfrmFolderOK = False Then
                Exit Sub
            End If

            ' A folder without train.exe is not accepted. OK runs the loop again and Cancel leaves
            ' without saving. strPfadStd is recomputed from the unchanged gstrMSTSPath at the top
            ' of the loop, so the picker reopens at the old folder, not at the rejected one.
            If Not FSO.FileExists(strPfadStd & gstrEnthalteneDatei) Then
                
                If UCase(gstrAddOnSprache) = "DE" Then
                    gvarMsgBoxAntwort = MsgBox("Kann MSTS im gewählten Verzeichnis nicht finden!", _
                                        MsgBoxStyle.OkCancel, _
                                        "Wo ist MSTS?")
                Else
                    gvarMsgBoxAntwort = MsgBox("Can't find MSTS in selected folder!", _
                                        MsgBoxStyle.OkCancel, _
                                        "Where is MSTS?")
                End If
                If gvarMsgBoxAntwort = vbOK Then
                Else
                    Exit Sub
                End If
            Else
                ' Exit Do is the only way out of the loop that reaches the save below; every other
                ' exit leaves the handler.
                Exit Do
            End If
        Loop

        ' Only a folder that passed the train.exe test gets here. gfncWriteDataToRegistry takes
        ' every setting at once, so changing one value writes them all again. Flag-like settings
        ' are passed upper-cased, while paths and file counts go as they are.
        gstrMSTSPath = strPfadStd
        gfncWriteDataToRegistry(gstrAddOnPath, _
                                UCase(gstrAddOnSeasonSound), _
                                UCase(gstrAddOnNoLevelCrossSound), _
                                gstrAddOnOpenRailsPath, _
                                UCase(gstrAddOnFensterModus), _
                                UCase(gstrAddOnAlwaysClose), _
                                UCase(gstrAddOnSprache), _
                                UCase(gstrAddOnWheelsToSlow), _
                                gstrMSTSPath, _
                                gstrRegRootFileAnzahl, _
                                gstrRegROUTESFileAnzahl, _
                                gstrRegTRAINS_TRAINSETFileAnzahl, _
                                gstrRegTRAINS_CONSISTSFileAnzahl, _
                                gstrRegACTIVITIESFileAnzahl, _
                                UCase(gstrAddOnSigLightsOff), _
                                gstrIndexLastORAct)
    End Sub
    ''' <summary>
    ''' Same flow as cmdMSTSPath_Click, but for the folder that must contain RunActivity.exe, and
    ''' the result is stored in gstrAddOnOpenRailsPath. Unlike there, frmFolder.Text1_TextChanged is
    ''' not called before the picker opens.
    ''' </summary>
    Private Sub cmdORPath_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles cmdORPath.Click
        Dim FSO
        Dim strPfadStd As String

        FSO = CreateObject("Scripting.FileSystemObject")

        gstrEnthalteneDatei = "RunActivity.exe"

        Do
            ' The start folder is again the stored path when it still holds the file, otherwise
            ' Program Files with a trailing backslash.
            If FSO.FileExists(gstrAddOnOpenRailsPath & gstrEnthalteneDatei) Then
                strPfadStd = gstrAddOnOpenRailsPath
            Else
                strPfadStd = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\"
            End If

            If UCase(gstrAddOnSprache) = "DE" Then
                gfrmFolderText = " Wähle das Open Rails Verzeichnis, welches die Datei " & """RunActivity.exe"" enthält."
            Else
                gfrmFolderText = " Select Open Rails directory containing " & """RunActivity.exe""."
            End If

            gstrfrmFolderTag = gstrEnthalteneDatei

            frmFolder.drvLaufwerkListBox.Drive = strPfadStd
            frmFolder.Dir1.Path = strPfadStd

            ' The dialog is modal to this window, so the code below reads gblnfrmFolderOK and
            ' gstrfrmFolder only after the user has closed it.
            frmFolder.ShowDialog(Me)

            If gblnfrmFolderOK = True Then
                strPfadStd = gstrfrmFolder
            End If

            If gblnfrmFolderOK = False Then
                Exit Sub
            End If

            ' As in the other picker, OK reopens the dialog, starting again from
            ' gstrAddOnOpenRailsPath or Program Files, and Cancel leaves without saving anything.
            If Not FSO.FileExists(strPfadStd & gstrEnthalteneDatei) Then
                
                If UCase(gstrAddOnSprache) = "DE" Then
                    gvarMsgBoxAntwort = MsgBox("Kann Open Rails im gewählten Verzeichnis nicht finden!", _
                                        MsgBoxStyle.OkCancel, _
                                        "Wo ist Open Rails?")
                Else
                    gvarMsgBoxAntwort = MsgBox("Can't find Open Rails in selected folder!", _
                                        MsgBoxStyle.OkCancel, _
                                        "Where is Open Rails?")
                End If
                If gvarMsgBoxAntwort = vbOK Then
                Else
                    Exit Sub
                End If
            Else
                Exit Do
            End If
        Loop

        ' Saved together with all other settings, so gstrMSTSPath and the stored file counts are
        ' written again unchanged.
        gstrAddOnOpenRailsPath = strPfadStd
            gfncWriteDataToRegistry(gstrAddOnPath, _
                                    UCase(gstrAddOnSeasonSound), _
                                    UCase(gstrAddOnNoLevelCrossSound), _
                                    gstrAddOnOpenRailsPath, _
                                    UCase(gstrAddOnFensterModus), _
                                    UCase(gstrAddOnAlwaysClose), _
                                    UCase(gstrAddOnSprache), _
                                    UCase(gstrAddOnWheelsToSlow), _
                                    gstrMSTSPath, _
                                    gstrRegRootFileAnzahl, _
                                    gstrRegROUTESFileAnzahl, _
                                    gstrRegTRAINS_TRAINSETFileAnzahl, _
                                    gstrRegTRAINS_CONSISTSFileAnzahl, _
                                    gstrRegACTIVITIESFileAnzahl, _
                                    UCase(gstrAddOnSigLightsOff), _
                                    gstrIndexLastORAct)
    End Sub
    
    ''' <summary>
    ''' Stores "DE" and relabels both this window and the main form right away, through subCaptions
    ''' and frmHaupt.subCaptionsHauptForm.
    ''' </summary>
    Private Sub optDeutsch_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles optDeutsch.Click
        gstrAddOnSprache = "DE"
        subCaptions()
        frmHaupt.subCaptionsHauptForm()
    End Sub
    
    ''' <summary>
    ''' Most language tests compare UCase(gstrAddOnSprache) with "DE" only, so any other value shows
    ''' the English texts. The English manual copy in cmdInstalliere_Click is the one place that
    ''' tests for "EN" instead.
    ''' </summary>
    Private Sub optEnglisch_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles optEnglisch.Click
        gstrAddOnSprache = "EN"
        subCaptions()
        frmHaupt.subCaptionsHauptForm()
    End Sub
    ''' <summary>
    ''' Cancels every close while lblAnzeige has text. Install and uninstall set that text at their
    ''' start and clear it at their end, so the window stays open while files are copied or deleted.
    ''' The comparison &gt; "" is true for any non-empty text.
    ''' </summary>
    Private Sub frmConfig_FormClosing(ByVal sender As Object, _
                                      ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If lblAnzeige.Text > "" Then
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' End stops the whole application, not just this form. It runs after a finished uninstall
    ''' (gblnAusstiegNachDeinstallation) or whenever gblnAddOnBereitsInstalliert is False.
    ''' </summary>
    Private Sub frmConfig_FormClosed(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If gblnAusstiegNachDeinstallation = True _
        Or gblnAddOnBereitsInstalliert = False Then
            End
        End If
    End Sub

    ''' <summary>
    ''' Colors the form from the OLE color in gclrbackFarbe. Every button, recognised by the "cmd"
    ''' prefix of its name, gets the system control color so it does not take on the form's color.
    ''' </summary>
    Private Sub frmConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objControl
       
        Me.BackColor = ColorTranslator.FromOle(gclrbackFarbe)

        ' Controls lists only direct children, so the form and each of the four frames are walked
        ' separately. The first loop alone would miss every button that sits inside a frame.
        For Each objControl In Me.Controls
            If Strings.Left(objControl.name, 3) = "cmd" Then
                objControl.BackColor = System.Drawing.SystemColors.Control
            End If
        Next

        For Each objControl In Me.fraAddOnPath.Controls
            If Strings.Left(objControl.name, 3) = "cmd" Then
                objControl.BackColor = System.Drawing.SystemColors.Control
            End If
        Next

        For Each objControl In Me.fraAddOnConfig.Controls
            If Strings.Left(objControl.name, 3) = "cmd" Then
                objControl.BackColor = System.Drawing.SystemColors.Control
            End If
        Next

        For Each objControl In Me.fraMSTSConfig.Controls
            If Strings.Left(objControl.name, 3) = "cmd" Then
                objControl.BackColor = System.Drawing.SystemColors.Control
            End If
        Next

        For Each objControl In Me.fraORConfig.Controls
            If Strings.Left(objControl.name, 3) = "cmd" Then
                objControl.BackColor = System.Drawing.SystemColors.Control
            End If
        Next

        ' Any language value other than "DE" is shown by checking the English radio button.
        If UCase(gstrAddOnSprache) <> "DE" Then
            optEnglisch.Checked = True
        End If

        ' subCaptions runs before the block below because it disables cmdSuchen and
        ' cmdDefaultFolder whenever the path box is read-only. For a fresh install the block then
        ' enables them again.
        subCaptions()

        ' Before the first install, the path can be changed only through the picker or the default
        ' button: the box is read-only but white. The actions that need an installed add-on
        ' (uninstall, both link buttons and the RunActivity.exe folder) are disabled.
        If gblnAddOnUpDate01BereitsInstalliert = False Then
            txtInstDirectory.ReadOnly = True
            txtInstDirectory.BackColor = ColorTranslator.FromOle(&HFFFFFF)
            cmdSuchen.Enabled = True
            cmdDefaultFolder.Enabled = True
            cmdDeInstalliere.Enabled = False
            cmdLnkDesk.Enabled = False
            cmdLnkProg.Enabled = False
            cmdORPath.Enabled = False
        End If
        ' The box starts with gstrAddOnPath, the same global that the install copies into.
        txtInstDirectory.Text = gstrAddOnPath
    End Sub
    ''' <summary>
    ''' Sets every caption and tool tip of this window for the current language. It runs on load and
    ''' on every language switch, so anything it changes besides text is applied again each time.
    ''' </summary>
    Private Sub subCaptions()
        ' Whenever the path box is read-only, the picker and default buttons are disabled and the
        ' box gets the back color from the OLE value below. This check runs on every call, not
        ' only on load.
        If txtInstDirectory.ReadOnly = True Then
            cmdSuchen.Enabled = False
            cmdDefaultFolder.Enabled = False
            txtInstDirectory.BackColor = ColorTranslator.FromOle(&H8000000F)
        End If
        If UCase(gstrAddOnSprache) = "DE" Then
            ' Titles and tool tips embed gstrAddOnName in double quotes; the doubled quotes inside
            ' the literal produce one quote character each.
            Me.Text = "Konfiguration " & """" & gstrAddOnName & """"

            cmdClose.Text = "Schließen"
            ToolTip1.SetToolTip(cmdClose, " Schließe das Konfigurationfenster ")

            fraAddOnPath.Text = "Installationsverzeichnis von " & """" & gstrAddOnName & """"
            cmdDefaultFolder.Text = "Standard..."
            ToolTip1.SetToolTip(cmdDefaultFolder, " Standardverzeichnis für " & """" & gstrAddOnName & """" & " einstellen ")
            ToolTip1.SetToolTip(txtInstDirectory, " Installationsverzeichnis von " & """" & gstrAddOnName & """" & " ")
            cmdSuchen.Text = "Durchsuchen..."
            ToolTip1.SetToolTip(cmdSuchen, " Verzeichnis wählen ")

            fraAddOnConfig.Text = "Konfiguration von " & """" & gstrAddOnName & """"

            cmdInstalliere.Text = "Installation..."
            ToolTip1.SetToolTip(cmdInstalliere, " Installiere " & """" & gstrAddOnName & """" & " erneut ")
            cmdDeInstalliere.Text = "Deinstallation..."
            ToolTip1.SetToolTip(cmdDeInstalliere, " DeInstalliere " & """" & gstrAddOnName & """" & " ")
            cmdLnkDesk.Text = "Desktoplink"
            ToolTip1.SetToolTip(cmdLnkDesk, " Erzeugt eine Desktopverknüpfung für " & """" & gstrAddOnName & """" & " ")
            cmdLnkProg.Text = "Startmenulink"
            ToolTip1.SetToolTip(cmdLnkProg, " Erzeugt eine Startmenuverknüpfung für " & """" & gstrAddOnName & """" & " ")

            fraMSTSConfig.Text = "Konfiguration MSTS"
            cmdMSTSPath.Text = "Verzeichnis..."
            ToolTip1.SetToolTip(cmdMSTSPath, " Installationsverzeichnis von MSTS wählen ")

            fraORConfig.Text = "Konfiguration Open Rails"
            cmdORPath.Text = "Verzeichnis..."
            ToolTip1.SetToolTip(cmdORPath, " Installationsverzeichnis von Open Rails wählen ")
        Else
            Me.Text = "Configuration " & """" & gstrAddOnName & """"

            cmdClose.Text = "Close"
            ToolTip1.SetToolTip(cmdClose, " Close configuration window ")

            fraAddOnPath.Text = "Install path of " & """" & gstrAddOnName & """"
            cmdDefaultFolder.Text = "Default..."
            ToolTip1.SetToolTip(cmdDefaultFolder, " Reset to default directory for " & """" & gstrAddOnName & """" & " ")
            ToolTip1.SetToolTip(txtInstDirectory, " Path of installation of " & """" & gstrAddOnName & """" & " ")
            cmdSuchen.Text = "Search..."
            ToolTip1.SetToolTip(cmdSuchen, " Choose directory ")

            fraAddOnConfig.Text = "Configuration of " & """" & gstrAddOnName & """"

            cmdInstalliere.Text = "ReInstall..."
            ToolTip1.SetToolTip(cmdInstalliere, " Install " & """" & gstrAddOnName & """" & " again ")
            cmdDeInstalliere.Text = "UnInstall..."
            ToolTip1.SetToolTip(cmdDeInstalliere, " Uninstall " & """" & gstrAddOnName & """" & " ")
            cmdLnkDesk.Text = "Desktop link"
            ToolTip1.SetToolTip(cmdLnkDesk, " Create a desktop link to " & """" & gstrAddOnName & """" & " ")
            cmdLnkProg.Text = "Startmenu link"
            ToolTip1.SetToolTip(cmdLnkProg, " Create a startmenu link to " & """" & gstrAddOnName & """" & " ")

            fraMSTSConfig.Text = "Configuration MSTS"
            cmdMSTSPath.Text = "Directory..."
            ToolTip1.SetToolTip(cmdMSTSPath, " Select directory where MSTS is installed ")

            fraORConfig.Text = "Configuration Open Rails"
            cmdORPath.Text = "Directory..."
            ToolTip1.SetToolTip(cmdORPath, " Select directory where Open Rails is installed ")
        End If
        ' Before the first install, the path tool tip and the install button are relabeled
        ' afterwards, replacing the reinstall wording set above.
        If gblnAddOnUpDate01BereitsInstalliert = False Then
            If UCase(gstrAddOnSprache) = "DE" Then
                ToolTip1.SetToolTip(txtInstDirectory, " Geben Sie hier den Pfad ein, in welchem " & """" & gstrAddOnName & """" & " installiert werden soll ")
                cmdInstalliere.Text = "Installation..."
                ToolTip1.SetToolTip(cmdInstalliere, " Installiere " & """" & gstrAddOnName & """" & " ")

            Else
                ToolTip1.SetToolTip(txtInstDirectory, " Enter here the path to where " & """" & gstrAddOnName & """" & " should be installed ")
                cmdInstalliere.Text = "Install..."
                ToolTip1.SetToolTip(cmdInstalliere, " Install " & """" & gstrAddOnName & """" & " ")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Decides whether gstrAddOnPath may be deleted and returns the findings that stand against it;
    ''' an empty result means go ahead. Each finding is one line that starts with "-" and ends in a
    ''' Cr. Findings that mark the folder as a simulator install (pblnIsMSTS) produce an OK-only box
    ''' and are always returned. Other findings ask Yes/No, and a Yes clears them. Every box also
    ''' leaves its answer in gvarMsgBoxAntwort.
    ''' </summary>
    Public Function fncCheckIfAddOnPathIsMSTSPath() As String
        On Error GoTo fncCheckIfAddOnPathIsMSTSPath_Error
        Dim strMeldung As String = ""
        Dim FSO = CreateObject("Scripting.FileSystemObject")
        Dim intDateiAnzahl As Integer = 0
        Dim pblnIsMSTS As Boolean = False
        Dim blnWarnen As Boolean = False

        ' Paths are compared case-insensitively. A match with the simulator path from the registry
        ' (gstrMSTSRegPath) blocks the uninstall outright. A match with the chosen gstrMSTSPath,
        ' tested only when the first comparison fails, only warns.
        If UCase(gstrAddOnPath) = UCase(gstrMSTSRegPath) Then
            If UCase(gstrAddOnSprache) = "DE" Then
                strMeldung = strMeldung & "-AddOn-Pfad ist gleich Registry-MSTS-Pfad!!!" & ControlChars.Cr
            Else
                strMeldung = strMeldung & "-AddOn-Path is the same like Registry-MSTS-Path!!!" & ControlChars.Cr
            End If
            pblnIsMSTS = True
            blnWarnen = True
        Else
            If UCase(gstrAddOnPath) = UCase(gstrMSTSPath) Then
                If UCase(gstrAddOnSprache) = "DE" Then
                    strMeldung = strMeldung & "-AddOn-Pfad ist gleich gewähltem MSTS-Pfad!" & ControlChars.Cr
                Else
                    strMeldung = strMeldung & "-AddOn-Path is the same like selected MSTS-Path!" & ControlChars.Cr
                End If
                blnWarnen = True
            End If
        End If

        ' train.exe or launcher.exe inside the add-on folder marks it as a simulator install and
        ' blocks the uninstall. The TUTORIAL ROUTE folder tested below only warns.
        If FSO.FileExists(gstrAddOnPath & "train.exe") = True Then
            If UCase(gstrAddOnSprache) = "DE" Then
                strMeldung = strMeldung & "-" & """train.exe"" gefunden" & ControlChars.Cr
            Else
                strMeldung = strMeldung & "-" & """train.exe"" found" & ControlChars.Cr
            End If
            pblnIsMSTS = True
            blnWarnen = True
        End If
        If FSO.FileExists(gstrAddOnPath & "launcher.exe") = True Then
            If UCase(gstrAddOnSprache) = "DE" Then
                strMeldung = strMeldung & "-" & """launcher,exe"" gefunden" & ControlChars.Cr
            Else
                strMeldung = strMeldung & "-" & """launcher,exe"" found" & ControlChars.Cr
            End If
            pblnIsMSTS = True
            blnWarnen = True
        End If
        If FSO.FolderExists(gstrAddOnPath & "routes\TUTORIAL ROUTE\") = True Then
            If UCase(gstrAddOnSprache) = "DE" Then
                strMeldung = strMeldung & "-TUTORIAL ROUTE gefunden" & ControlChars.Cr
            Else
                strMeldung = strMeldung & "-TUTORIAL ROUTE found" & ControlChars.Cr
            End If
            blnWarnen = True
        End If

        ' The expected root count is the stored one plus one for UpDateOk.exe and one for a saves
        ' folder, each only if present. For example, a stored "12" with both present expects 14.
        ' Val turns the stored string into a number and gives 0 for a non-numeric value.
        intDateiAnzahl = Val(gstrRegRootFileAnzahl)

        If FSO.FileExists(gstrAddOnPath & "UpDateOk.exe") Then
            intDateiAnzahl = intDateiAnzahl + 1
        End If
        If FSO.FolderExists(gstrAddOnPath & "saves") = True Then
            intDateiAnzahl = intDateiAnzahl + 1
        End If

        ' subLiesDateiFeld leaves its count in gintArrDateiAnzahl, which each test reads before
        ' the next call replaces it. A changed root count or activity count is a finding but sets
        ' neither flag, so on its own it leads only to the milder question further down.
        subLiesDateiFeld(gstrAddOnPath, True, "")
        If gintArrDateiAnzahl <> intDateiAnzahl Then
            If UCase(gstrAddOnSprache) = "DE" Then
                strMeldung = strMeldung & "-Gesamtanzahl der Dateien ist geändert" & ControlChars.Cr
            Else
                strMeldung = strMeldung & "-Total number of files is changed" & ControlChars.Cr
            End If
        End If

        subLiesDateiFeld(gstrAddOnPath & "routes\" & gstrAddOnNameROUTE & "\ACTIVITIES", True, "")
        If gintArrDateiAnzahl <> Val(gstrRegACTIVITIESFileAnzahl) Then
            If UCase(gstrAddOnSprache) = "DE" Then
                strMeldung = strMeldung & "-Anzahl der Activities ist geändert" & ControlChars.Cr
            Else
                strMeldung = strMeldung & "-Number of Activities is changed" & ControlChars.Cr
            End If
        End If

        ' For routes, trainset and consists, any difference from the stored count, up or down,
        ' adds a finding and sets blnWarnen, which selects the stronger warning text.
        subLiesDateiFeld(gstrAddOnPath & "routes", True, "")
        If gintArrDateiAnzahl <> Val(gstrRegROUTESFileAnzahl) Then
            If UCase(gstrAddOnSprache) = "DE" Then
                strMeldung = strMeldung & "-mehr als 1 Strecke in ROUTES gefunden" & ControlChars.Cr
            Else
                strMeldung = strMeldung & "-more than 1 route found in ROUTES" & ControlChars.Cr
            End If
            blnWarnen = True
        End If

        subLiesDateiFeld(gstrAddOnPath & "trains\trainset", True, "")
        If gintArrDateiAnzahl <> Val(gstrRegTRAINS_TRAINSETFileAnzahl) Then
            If UCase(gstrAddOnSprache) = "DE" Then
                strMeldung = strMeldung & "-die Anzahl der Verzeichnisse in TRAINSET hat sich geändert" & ControlChars.Cr
            Else
                strMeldung = strMeldung & "-the number of folders in directory TRAINSET has changed" & ControlChars.Cr
            End If
            blnWarnen = True
        End If

        subLiesDateiFeld(gstrAddOnPath & "trains\consists", True, "")
        If gintArrDateiAnzahl <> Val(gstrRegTRAINS_CONSISTSFileAnzahl) Then
            If UCase(gstrAddOnSprache) = "DE" Then
                strMeldung = strMeldung & "-die Anzahl der Verzeichnisse in CONSISTS hat sich geändert" & ControlChars.Cr
            Else
                strMeldung = strMeldung & "-the number of folders in directory CONSISTS has changed" & ControlChars.Cr
            End If
            blnWarnen = True
        End If

        ' The GUI folder counts as unchanged only if all six screen files exist and all have the
        ' same size. The chained Ifs compare neighbours, so sizes 500, 500, 500, 500, 500 and 512
        ' fail at the last step.
        Dim GuiVerzeichnisAktuell As Boolean = False

        If FSO.FileExists(gstrAddOnPath & "GUI\SCREENS\acela.ace") = True _
        And FSO.FileExists(gstrAddOnPath & "GUI\SCREENS\bnsf.ace") = True _
        And FSO.FileExists(gstrAddOnPath & "GUI\SCREENS\hisatsu.ace") = True _
        And FSO.FileExists(gstrAddOnPath & "GUI\SCREENS\odakyu.ace") = True _
        And FSO.FileExists(gstrAddOnPath & "GUI\SCREENS\orient.ace") = True _
        And FSO.FileExists(gstrAddOnPath & "GUI\SCREENS\scots.ace") = True Then

            Dim acelaGUI = FSO.GetFile(gstrAddOnPath & "GUI\SCREENS\acela.ace")
            Dim bnsfGUI = FSO.GetFile(gstrAddOnPath & "GUI\SCREENS\bnsf.ace")
            Dim hisatsuGUI = FSO.GetFile(gstrAddOnPath & "GUI\SCREENS\hisatsu.ace")
            Dim odakyuGUI = FSO.GetFile(gstrAddOnPath & "GUI\SCREENS\odakyu.ace")
            Dim orientGUI = FSO.GetFile(gstrAddOnPath & "GUI\SCREENS\orient.ace")
            Dim scotsGUI = FSO.GetFile(gstrAddOnPath & "GUI\SCREENS\scots.ace")

            If acelaGUI.Size = bnsfGUI.Size Then
                If bnsfGUI.Size = hisatsuGUI.Size Then
                    If hisatsuGUI.Size = odakyuGUI.Size Then
                        If odakyuGUI.Size = orientGUI.Size Then
                            If orientGUI.Size = scotsGUI.Size Then
                                GuiVerzeichnisAktuell = True
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' A GUI folder that fails this test marks the folder as a simulator install and blocks the
        ' uninstall. If there is no GUI folder at all, nothing is added.
        If GuiVerzeichnisAktuell = False And FSO.FolderExists(gstrAddOnPath & "GUI") Then
            If UCase(gstrAddOnSprache) = "DE" Then
                strMeldung = strMeldung & "-Änderungen an GUI-Dateien entdeckt" & ControlChars.Cr
            Else
                strMeldung = strMeldung & "-Changed GUI-files found" & ControlChars.Cr
            End If
            pblnIsMSTS = True
            blnWarnen = True
        End If
        ' With pblnIsMSTS set, only an OK box is shown and the findings are returned unchanged, so
        ' the caller refuses. The answer left in gvarMsgBoxAntwort is then OK, not Yes.
        If pblnIsMSTS = True Then
            If UCase(gstrAddOnSprache) = "DE" Then
                gvarMsgBoxAntwort = MsgBox("Die Deinstallation kann nicht durchgeführt werden, weil das AddOn-Verzeichnis von " & """" & gstrAddOnName & """" & " nicht dem Originalzustand entspricht:" & vbCr & vbCr _
                                       & strMeldung & vbCr & vbCr _
                                       & "Möglicherweise sind AddOn- und MSTS-Verzeichnis gleich!", _
                                       MsgBoxStyle.OkOnly, _
                                       "Deinstallation nicht möglich!")
            Else
                gvarMsgBoxAntwort = MsgBox("The uninstallation can not be performed because the addon path of " & """" & gstrAddOnName & """" & " does not match the original status:" & vbCr & vbCr _
                                       & strMeldung & vbCr & vbCr _
                                       & "Maybe addon and MSTS path are the same!", _
                                       MsgBoxStyle.OkOnly, _
                                       "Can't uninstall!")
            End If
        Else
            ' Without pblnIsMSTS, findings lead to a Yes/No question with No preselected: the
            ' strong text when blnWarnen is set, the milder one when only the root or activity
            ' counts changed. No findings at all return an empty string without asking anything.
            If strMeldung > "" Then
                If blnWarnen = True Then
                    If UCase(gstrAddOnSprache) = "DE" Then
                        gvarMsgBoxAntwort = MsgBox("!!! Möglicherweise sind AddOn und MSTS-Verzeichnis gleich ?!!!" & vbCr & vbCr _
                                               & "Beim Deinstallieren könnte daher die gesamte MSTS-Installation beschädigt werden." & vbCr _
                                               & "Im AddOn-Verzeichnis von " & """" & gstrAddOnName & """" & " wurden seit der Installation Änderungen vorgenommen:" & vbCr & vbCr _
                                               & strMeldung & vbCr & vbCr _
                                               & "!!! Möglicherweise sind AddOn und MSTS-Verzeichnis gleich ?!!!" & vbCr & vbCr _
                                               & "Daher könnte die gesamte MSTS Installtions beschädigt werden!" & vbCr & vbCr _
                                               & "Soll also das AddOn " & """" & gstrAddOnName & """" & " unter diesen Umständen tatsächlich gelöscht werden?", _
                                               MsgBoxStyle.DefaultButton2 _
                                               Or MsgBoxStyle.YesNo, _
                                               "Wirklich deinstallieren?")
                    Else
                        gvarMsgBoxAntwort = MsgBox("!!! Maybe addon and MSTS path are the same ?!!!" & vbCr & vbCr _
                                               & "Uninstalling the addon could therefore damage the whole MSTS installation on Your computer." & vbCr _
                                               & "In the addon directory of " & """" & gstrAddOnName & """" & " changes were made since the installation:" & vbCr & vbCr _
                                               & strMeldung & vbCr & vbCr _
                                               & "!!! Maybe addon and MSTS path are the same ?!!!" & vbCr & vbCr _
                                               & "Damage of main MSTS installation could be the result!" & vbCr & vbCr _
                                               & "Do you really want to delete the addon " & """" & gstrAddOnName & """" & " under these circumstances?", _
                                               MsgBoxStyle.DefaultButton2 _
                                               Or MsgBoxStyle.YesNo, _
                                               "Really uninstall?")
                    End If
                Else
                    If UCase(gstrAddOnSprache) = "DE" Then
                        gvarMsgBoxAntwort = MsgBox("Das AddOn-Verzeichnis von " & """" & gstrAddOnName & """" & " ist nicht mehr im Originalzustand! Es wurden Änderugen vorgenommen:" & vbCr & vbCr _
                                               & strMeldung & vbCr & vbCr _
                                               & "Soll das Verzeichnis unter diesen Umständen wirklich gelöscht werden?", _
                                               MsgBoxStyle.DefaultButton2 _
                                               Or MsgBoxStyle.YesNo, _
                                               "Wirklich deinstallieren?")
                    Else
                        gvarMsgBoxAntwort = MsgBox("The addon path of " & """" & gstrAddOnName & """" & " does not match the original status! There are changes made:" & vbCr & vbCr _
                                               & strMeldung & vbCr & vbCr _
                                               & "Do you really want to delete the directory under these circumstances?", _
                                               MsgBoxStyle.DefaultButton2 _
                                               Or MsgBoxStyle.YesNo, _
                                               "Really uninstall?")
                    End If
                End If
                ' A Yes clears the findings so the caller goes on deleting. A No returns them, and
                ' the caller prints them as the reasons for refusing.
                If gvarMsgBoxAntwort = MsgBoxResult.Yes Then
                    strMeldung = ""
                End If
            Else
                strMeldung = ""
            End If
        End If
        Return strMeldung

fncCheckIfAddOnPathIsMSTSPath_Error:
        ' An error in the check is a finding of its own, so the uninstall never goes on unchecked.
        Return strMeldung & "-" & Err.Description & ControlChars.Cr
    End Function
    ''' <summary>
    ''' Uninstalls after the confirmation here and the check in fncCheckIfAddOnPathIsMSTSPath. It
    ''' disables every control, removes a fixed set of folders and files from gstrAddOnPath and then
    ''' the root folder if nothing is left. It also deletes the route .ini under gstrUSBStickPath
    ''' and the links, and sets gblnAusstiegNachDeinstallation so that closing the window ends the
    ''' program. The error label resumes with the next statement, so a failing step is skipped and
    ''' the later ones still run.
    ''' </summary>
    Private Sub cmdDeInstalliere_Click(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles cmdDeInstalliere.Click
        On Error GoTo cmdDeInstalliere_Error
        Dim FSO
        Dim Verzeichnis As String

        FSO = CreateObject("Scripting.FileSystemObject")

        If UCase(gstrAddOnSprache) = "DE" Then
            gvarMsgBoxAntwort = MsgBox("Wollen Sie Streckendateien zu " & """" & gstrAddOnName & """" & " wirklich löschen?", _
                                        MsgBoxStyle.DefaultButton2 _
                                        Or MsgBoxStyle.YesNo, _
                                        "Wirklich löschen?")
        Else
            gvarMsgBoxAntwort = MsgBox("Do You really want to delete the route files of " & """" & gstrAddOnName & """" & " ?", _
                                        MsgBoxStyle.DefaultButton2 _
                                        Or MsgBoxStyle.YesNo, _
                                        "Really delete?")
        End If

        ' Only an explicit No stops here. DefaultButton2 makes No the answer for Enter.
        If gvarMsgBoxAntwort = vbNo Then
            Exit Sub
        End If

        Dim strFehlmeldung As String = ""

        ' An empty result lets the deletion start; any text is a list of findings that the Else
        ' branch prints instead.
        strFehlmeldung = fncCheckIfAddOnPathIsMSTSPath()

        If strFehlmeldung = "" Then
            ' gvarMsgBoxAntwort is global, and the check above may have replaced it with its own
            ' answer. When the findings are empty it is Yes in either case: the first answer
            ' stands, or the warning was confirmed.
            If FSO.FolderExists(gstrAddOnPath) And gvarMsgBoxAntwort = vbYes Then

                ' The controls are disabled one by one here, not through subConfigEnable, and
                ' nothing in this handler enables them again. subTextAusgabe calls DoEvents, so
                ' without this, clicks could start other actions in the middle of the deletion.
                optDeutsch.Enabled = False
                optEnglisch.Enabled = False
                cmdClose.Enabled = False
                cmdDefaultFolder.Enabled = False
                cmdSuchen.Enabled = False
                txtInstDirectory.Enabled = False
                cmdInstalliere.Enabled = False
                cmdDeInstalliere.Enabled = False
                cmdLnkDesk.Enabled = False
                cmdLnkProg.Enabled = False
                cmdMSTSPath.Enabled = False
                cmdORPath.Enabled = False

                ' Setting lblAnzeige also makes FormClosing cancel any attempt to close the window
                ' until the text is cleared at the end.
                If UCase(gstrAddOnSprache) = "DE" Then
                    lblAnzeige.Text = "Löschvorgang läuft..."
                    subTextAusgabe("Moment bitte. Das Löschen der Dateien wird vorbereitet.", True, True)
                Else
                    lblAnzeige.Text = "Deleting in progress..."
                    subTextAusgabe("One moment please. Preparing to delete.", True, True)
                End If
                Verzeichnis = gstrAddOnPath

                ' Each fixed subfolder is removed with its whole content. True is DeleteFolder's
                ' force flag, so read-only files go too. subPfadLoeschen skips names that do not
                ' exist and logs a failure instead of stopping.
                subPfadLoeschen(Verzeichnis & "1031", True)
                subPfadLoeschen(Verzeichnis & "1033", True)
                subPfadLoeschen(Verzeichnis & "FONTS", True)
                subPfadLoeschen(Verzeichnis & "GLOBAL", True)
                subPfadLoeschen(Verzeichnis & "GUI", True)
                subPfadLoeschen(Verzeichnis & "HELP", True)
                subPfadLoeschen(Verzeichnis & "ROUTES", True)
                subPfadLoeschen(Verzeichnis & "SOUND", True)
                subPfadLoeschen(Verzeichnis & "TRAINS", True)
                subPfadLoeschen(Verzeichnis & "SAVES", True)
                If UCase(gstrAddOnSprache) = "DE" Then
                    subTextAusgabe("Unterverzeichnisse gelöscht", True, True)
                Else
                    subTextAusgabe("Subdirectories deleted", True, True)
                End If

                ' The same for single files in the root: each is deleted only if present, and a
                ' failure is logged.
                subFileLoeschen(Verzeichnis & "0", True)
                subFileLoeschen(Verzeichnis & "app.fbk", True)
                subFileLoeschen(Verzeichnis & "default.fbk", True)
                subFileLoeschen(Verzeichnis & "dialog.dll", True)
                subFileLoeschen(Verzeichnis & "di_keys.dll", True)
                subFileLoeschen(Verzeichnis & "drivers.db", True)
                subFileLoeschen(Verzeichnis & "ebueula1.dll", True)
                subFileLoeschen(Verzeichnis & "ebueula2.dll", True)
                subFileLoeschen(Verzeichnis & "launcher.exe.lnk", True)
                subFileLoeschen(Verzeichnis & "LogInst.txt", True)
                subFileLoeschen(Verzeichnis & "MDRIVERS.DAT", True)
                subFileLoeschen(Verzeichnis & "menu.dll", True)
                subFileLoeschen(Verzeichnis & "SETUPENU.DLL", True)
                subFileLoeschen(Verzeichnis & "string.dll", True)
                subFileLoeschen(Verzeichnis & "train.exe.lnk", True)
                subFileLoeschen(Verzeichnis & "tsbmphlp.dll", True)
                subFileLoeschen(Verzeichnis & "tsmvhlp.dll", True)
                subFileLoeschen(Verzeichnis & "tsqtz.drv", True)
                subFileLoeschen(Verzeichnis & "tsqtz32.dll", True)

                If UCase(gstrAddOnSprache) = "DE" Then
                    subTextAusgabe("Dateien gelöscht", True, True)
                Else
                    subTextAusgabe("Files deleted", True, True)
                End If

                ' Waits three seconds by spinning on Timer before the root folder is counted
                ' again.
                Dim lngTimer As Double
                lngTimer = Timer
                Do While Timer - lngTimer < 3
                Loop

                subLiesDateiFeld(Verzeichnis, True, "")
                ' The root folder itself is removed only if it is now empty and its path is longer
                ' than a drive root; "D:\" has 3 characters and is never removed. The trailing
                ' backslash is cut before DeleteFolder, e.g. "D:\Addon\" becomes "D:\Addon".
                If Len(Verzeichnis) > 3 And _
                gintArrDateiAnzahl = 0 Then
                    Dim pstrVerzeichnis As String
                    pstrVerzeichnis = Verzeichnis
                    If Strings.Right(pstrVerzeichnis, 1) = "\" Then
                        pstrVerzeichnis = Strings.Left(pstrVerzeichnis, Len(pstrVerzeichnis) - 1)
                    End If

                    If FSO.FolderExists(pstrVerzeichnis) Then
                        FSO.DeleteFolder(pstrVerzeichnis, True)
                    End If
                Else
                    ' Otherwise every leftover is logged except names ending in KILL.BAT and the
                    ' program's own gstrAddOnNameEXE. gstrArrDateiNamen is read from index 1 up to
                    ' the count.
                    If gintArrDateiAnzahl > 0 Then
                        Dim intI As Integer
                        For intI = 1 To gintArrDateiAnzahl
                            If UCase(Strings.Right(gstrArrDateiNamen(intI), 8)) <> "KILL.BAT" And _
                            UCase(gstrArrDateiNamen(intI)) <> UCase(gstrAddOnNameEXE) Then
                                If UCase(gstrAddOnSprache) = "DE" Then
                                    subTextAusgabe("""" & gstrArrDateiNamen(intI) & """" & " wurde nicht gelöscht", True, True)
                                Else
                                    subTextAusgabe("""" & gstrArrDateiNamen(intI) & """" & " is not deleted", True, True)
                                End If
                            End If
                        Next intI
                    End If

                End If

                ' The route's .ini in the Daten folder under gstrUSBStickPath is removed as well,
                ' when it exists.
                If FSO.fileexists(gstrUSBStickPath & "Daten\" & gstrAddOnNameROUTE & ".ini") Then
                    FSO.deletefile(gstrUSBStickPath & "Daten\" & gstrAddOnNameROUTE & ".ini")
                End If

                ' Removes the desktop links named after gstrAddOnName. fncKillFile's result does
                ' not change anything, so a missing link is not reported.
                subDesktopLnkKill(gstrAddOnName & ".lnk")
                subDesktopLnkKill("Manual " & gstrAddOnName & ".lnk")
                If UCase(gstrAddOnSprache) = "DE" Then
                    subTextAusgabe("Desktopverknüpfung gelöscht", True, True)
                    subTextAusgabe(vbCr, True, False)
                    subTextAusgabe("Deinstallation abgeschlossen", True, False)
                Else
                    subTextAusgabe("Desktop link deleted", True, True)
                    subTextAusgabe(vbCr, True, False)
                    subTextAusgabe("Uninstalling done", True, False)
                End If

                ' subStartProgLnkKill shows its own box when the manual link is not found, in the
                ' middle of the final log lines.
                subStartProgLnkKill()
                If UCase(gstrAddOnSprache) = "DE" Then
                    subTextAusgabe("Startmenuverknüpfung gelöscht", True, True)
                Else
                    subTextAusgabe("Start menu link deleted", True, True)
                End If

                ' Clearing lblAnzeige lets the window close again. Because
                ' gblnAusstiegNachDeinstallation is set just below, FormClosed then ends the
                ' program.
                lblAnzeige.Text = ""
                If UCase(gstrAddOnSprache) = "DE" Then
                    gvarMsgBoxAntwort = MsgBox("""" & gstrAddOnName & """" & " ist jetzt deinstalliert.", _
                                            MsgBoxStyle.OkOnly, _
                                            "Dieser Zug ist abgefahren!")
                Else
                    gvarMsgBoxAntwort = MsgBox("""" & gstrAddOnName & """" & " is now uninstalled.", _
                                            MsgBoxStyle.OkOnly, _
                                            "This train has departed!")
                End If
                gblnAusstiegNachDeinstallation = True
            End If
        
        Else
            ' Findings are separated by Cr only, while a multi-line TextBox breaks lines on CrLf,
            ' so they are converted before being printed.
            strFehlmeldung = Replace(strFehlmeldung, vbCr, vbCrLf)
            If UCase(gstrAddOnSprache) = "DE" Then
                subTextAusgabe("Deinstallation nicht möglich, weil: " & vbCrLf & strFehlmeldung, True, True)
            Else
                subTextAusgabe("Not able to uninstall because of: " & vbCrLf & strFehlmeldung, True, True)
            End If
        End If
        ' Runs after both branches and puts the caret back at the top of the log, where the newest
        ' line is.
        subTextAusgabeCursorAufNull()
        Exit Sub
cmdDeInstalliere_Error:
        Resume Next
    End Sub
    ''' <summary>
    ''' Deletes one file if it exists. blnStrong is passed as DeleteFile's force flag, so True also
    ''' removes read-only files. An error logs one line and returns instead of raising to the
    ''' caller.
    ''' </summary>
    Private Sub subFileLoeschen(ByVal strFile, ByVal blnStrong)
        On Error GoTo subFileLoeschen_Error
        Dim FSO

        FSO = CreateObject("Scripting.FileSystemObject")

        If FSO.FileExists(strFile) Then
            FSO.DeleteFile(strFile, blnStrong)
        End If
        Exit Sub
subFileLoeschen_Error:
        If UCase(gstrAddOnSprache) = "DE" Then
            subTextAusgabe("Datei " & strFile & " kann nicht gelöscht werden", True, True)
        Else
            subTextAusgabe("File " & strFile & " can't be deleted", True, True)
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Same as subFileLoeschen for a whole folder with everything in it. A missing folder is
    ''' skipped silently.
    ''' </summary>
    Private Sub subPfadLoeschen(ByVal strPfad, ByVal blnStrong)
        On Error GoTo subPfadLoeschen_Error
        Dim FSO

        FSO = CreateObject("Scripting.FileSystemObject")

        If FSO.FolderExists(strPfad) Then
            FSO.DeleteFolder(strPfad, blnStrong)
        End If
        Exit Sub
subPfadLoeschen_Error:
        If UCase(gstrAddOnSprache) = "DE" Then
            subTextAusgabe("Verzeichnis " & strPfad & " kann nicht gelöscht werden.", True, True)
        Else
            subTextAusgabe("Folder " & strPfad & " can't be deleted.", True, True)
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Normalises a typed path into the form "X:\...\". It strips control characters and some
    ''' characters not allowed in names, collapses doubled separators, keeps only a colon in second
    ''' place, trims spaces around backslashes and runs of spaces, and forces a drive letter, colon
    ''' and backslash at the front and a backslash at the end. strPath is ByVal, so the caller's
    ''' variable is not changed.
    ''' </summary>
    Public Function fntPfadSauber(ByVal strPath) As String
        Dim strWork As String
        Dim intI As Integer

        strWork = strPath

        ' Codes below 32 and the six listed ones (", *, <, >, ? and |) are removed one code at a
        ' time. Codes from 128 to 255 pass through because none of them is listed.
        For intI = 0 To 255
            If intI < 32 _
            Or intI = 34 _
            Or intI = 42 _
            Or intI = 60 _
            Or intI = 62 _
            Or intI = 63 _
            Or intI = 124 Then
                strPath = Replace(strPath, Chr(intI), "")
            End If
        Next

        ' Each loop repeats until no pair is left, so any run collapses to one: "a\\\b" becomes
        ' "a\\b" on the first pass and "a\b" on the second.
        Do While InStr(strPath, "\\") > 0
            strPath = Replace(strPath, "\\", "\")
        Loop

        Do While InStr(strPath, "//") > 0
            strPath = Replace(strPath, "//", "/")
        Loop

        Do While InStr(strPath, "::") > 0
            strPath = Replace(strPath, "::", ":")
        Loop

        ' Only a colon in position 2 may stay. All colons become "*", the one in position 2 is
        ' turned back, and the remaining "*" are dropped; "*" cannot occur otherwise because it
        ' was stripped above. "C:\a:b" becomes "C:\ab". "ab:c" becomes "abc", which the fix-ups
        ' below turn into "a:\bc\". InStrRev gives 0 when no colon is left, which ends the loop.
        Do While InStrRev(strPath, ":") And InStrRev(strPath, ":") <> 2
            strPath = Replace(strPath, ":", "*")
            If Mid(strPath, 2, 1) = "*" Then
                Mid(strPath, 2, 1) = ":"
            End If
            strPath = Replace(strPath, "*", "")
        Loop
        ' Spaces directly after or before a backslash are removed and runs of spaces are shortened
        ' to one. For example, "D:\ my  dir \x" becomes "D:\my dir\x".
        Do While InStr(strPath, "\ ") > 0
            strPath = Replace(strPath, "\ ", "\")
        Loop
        Do While InStr(strPath, " \") > 0
            strPath = Replace(strPath, " \", "\")
        Loop
        Do While InStr(strPath, "  ") > 0
            strPath = Replace(strPath, "  ", " ")
        Loop

        ' The fix-ups run in this order: trailing backslash first, then a colon after the first
        ' character, then a backslash after the colon. For example, "D" becomes "D\", then "D:\",
        ' and the last test finds the backslash already in place.
        If Not Strings.Right(strPath, 1) = "\" Then
            strPath = strPath & "\"
        End If
        If Not Mid(strPath, 2, 1) = ":" Then
            strPath = Strings.Left(strPath, 1) & ":" & Mid(strPath, 2)
        End If
        If Not Mid(strPath, 3, 1) = "\" Then
            strPath = Strings.Left(strPath, 2) & "\" & Mid(strPath, 3)
        End If
        fntPfadSauber = strPath
    End Function
    ''' <summary>
    ''' Puts back the enabled states saved by the last subConfigEnable call and clears lblAnzeige,
    ''' which lets the window close again. It must come after a subConfigEnable. The saved flags are
    ''' globals, and cmdInstalliere_Click overwrites them after a first install so that this call
    ''' shows the installed layout.
    ''' </summary>
    Private Sub subConfigEnableRestore()
        optDeutsch.Enabled = goptDeutschEnabled_last
        optEnglisch.Enabled = goptEnglischEnabled_last
        cmdClose.Enabled = gcmdCloseEnabled_last
        cmdDefaultFolder.Enabled = gcmdDefaultFolderEnabled_last
        cmdSuchen.Enabled = gcmdSuchenEnabled_last
        txtInstDirectory.Enabled = gtxtInstDirectoryEnabled_last
        cmdInstalliere.Enabled = gcmdInstalliereEnabled_last
        cmdDeInstalliere.Enabled = gcmdDeInstalliereEnabled_last
        cmdLnkDesk.Enabled = gcmdLnkDeskEnabled_last
        cmdLnkProg.Enabled = gcmdLnkProgEnabled_last
        cmdMSTSPath.Enabled = gcmdMSTSPathEnabled_last
        cmdORPath.Enabled = gcmdORPathEnabled_last
        lblAnzeige.Text = ""
    End Sub
    ''' <summary>
    ''' Saves each control's enabled state in its global _last flag, then sets all twelve controls
    ''' to blnEnable. A second call before subConfigEnableRestore would overwrite the saved states
    ''' with the ones already changed.
    ''' </summary>
    Private Sub subConfigEnable(ByVal blnEnable As Boolean)
        goptDeutschEnabled_last = optDeutsch.Enabled
        goptEnglischEnabled_last = optEnglisch.Enabled
        gcmdCloseEnabled_last = cmdClose.Enabled
        gcmdDefaultFolderEnabled_last = cmdDefaultFolder.Enabled
        gcmdSuchenEnabled_last = cmdSuchen.Enabled
        gtxtInstDirectoryEnabled_last = txtInstDirectory.Enabled
        gcmdInstalliereEnabled_last = cmdInstalliere.Enabled
        gcmdDeInstalliereEnabled_last = cmdDeInstalliere.Enabled
        gcmdLnkDeskEnabled_last = cmdLnkDesk.Enabled
        gcmdLnkProgEnabled_last = cmdLnkProg.Enabled
        gcmdMSTSPathEnabled_last = cmdMSTSPath.Enabled
        gcmdORPathEnabled_last = cmdORPath.Enabled

        optDeutsch.Enabled = blnEnable
        optEnglisch.Enabled = blnEnable
        cmdClose.Enabled = blnEnable
        cmdDefaultFolder.Enabled = blnEnable
        cmdSuchen.Enabled = blnEnable
        txtInstDirectory.Enabled = blnEnable
        cmdInstalliere.Enabled = blnEnable
        cmdDeInstalliere.Enabled = blnEnable
        cmdLnkDesk.Enabled = blnEnable
        cmdLnkProg.Enabled = blnEnable
        cmdMSTSPath.Enabled = blnEnable
        cmdORPath.Enabled = blnEnable
    End Sub
    ''' <summary>
    ''' Installs or reinstalls the add-on from the UpDate01 folder under the current directory into
    ''' gstrAddOnPath. The path in txtInstDirectory is checked first: it must differ from
    ''' gstrMSTSPath, must not hold train.exe, must be longer than three characters and must exist,
    ''' and the user must confirm. Then the tree is copied, the file counts are stored, everything
    ''' is written to the registry, start-menu links are made, the log is saved into the target, the
    ''' program copies itself there and desktop links are offered.
    ''' </summary>
    Private Sub cmdInstalliere_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles cmdInstalliere.Click
        ' The error label marks the install as failed and resumes with the next statement. One
        ' failed copy or link therefore does not stop the rest, and the final message reports that
        ' errors occurred.
        On Error GoTo cmdInstalliere_Error

        Dim blnMitFehler As Boolean = False
        Dim blnWirklichWiederInstallieren As Boolean
        Dim blnCancel As Boolean = False
        Dim strFehler As String
        Dim lngTimer
        Dim FSO = CreateObject("Scripting.FileSystemObject")

        ' Disables every control and saves their states. Every way out of this handler below ends
        ' in subConfigEnableRestore, including the Exit Sub after a No.
        subConfigEnable(False)
        blnWirklichWiederInstallieren = False

        ' Without the source folder under the current directory, frmInstallHelp is shown instead
        ' and nothing is installed.
        If Not FSO.FolderExists(CurDir() & "\Usedom_in_den_1920ern UpDate01\") Then
            frmInstallHelp.ShowDialog(Me)
        ElseIf UCase(gstrMSTSPath) = UCase(txtInstDirectory.Text) Then
            If UCase(gstrAddOnSprache) = "DE" Then
                gvarMsgBoxAntwort = MsgBox("Der gewählte Pfad für " & """" & gstrAddOnName & """" & ":" & vbCr _
                                        & vbCr & gstrMSTSPath & vbCr & vbCr _
                                        & "ist identisch mit dem Pfad von Microsoft Train Simulator!" & vbCr & vbCr _
                                        & "Geben Sie einen anderen Pfad an.", _
                                                MsgBoxStyle.OkOnly, _
                                           "Installationsverzeichnis falsch!")
            Else
                gvarMsgBoxAntwort = MsgBox("The selected path for " & """" & gstrAddOnName & """" & ":" & vbCr _
                                        & vbCr & gstrMSTSPath & vbCr & vbCr _
                                        & "is identical to the path of Microsoft Train Simulator!" & vbCr & vbCr _
                                        & "Enter a different path.", _
                                                MsgBoxStyle.OkOnly, _
                                           "Installation Directory wrong!")
            End If
        ElseIf FSO.FileExists(txtInstDirectory.Text & "train.exe") Then
            If UCase(gstrAddOnSprache) = "DE" Then
                gvarMsgBoxAntwort = MsgBox("Der gewählte Pfad für " & """" & gstrAddOnName & """" & ":" & vbCr _
                                        & vbCr & txtInstDirectory.Text & vbCr & vbCr _
                                        & "ist identisch mit einem Pfad von Microsoft Train Simulator!" & vbCr & vbCr _
                                        & "Geben Sie einen anderen Pfad an.", _
                                                MsgBoxStyle.OkOnly, _
                                           "Installationsverzeichnis falsch!")
            Else
                gvarMsgBoxAntwort = MsgBox("The selected path for " & """" & gstrAddOnName & """" & ":" & vbCr _
                                        & vbCr & txtInstDirectory.Text & vbCr & vbCr _
                                        & "is identical to the path of Microsoft Train Simulator!" & vbCr & vbCr _
                                        & "Enter a different path.", _
                                                MsgBoxStyle.OkOnly, _
                                           "Installation Directory wrong!")
            End If
        Else
            ' Three characters cover a bare drive root such as "D:\". Trim means surrounding
            ' spaces do not count toward the length.
            If Len(Trim(txtInstDirectory.Text)) <= 3 Then
                If UCase(gstrAddOnSprache) = "DE" Then
                    gvarMsgBoxAntwort = MsgBox("Installationsverzeichnis zu kurz! Geben Sie ein Unterverzeichnis an!", _
                                                    MsgBoxStyle.OkOnly, _
                                               "Installationsverzeichnis falsch!")
                Else
                    gvarMsgBoxAntwort = MsgBox("Installation path to short! Enter a subfolder!", _
                                                    MsgBoxStyle.OkOnly, _
                                               "Installation path wrong!")
                End If
            Else
                ' The question is asked only for an existing folder. A folder that does not exist
                ' leaves blnWirklichWiederInstallieren False, so nothing is installed below. A
                ' first install asks with Yes preselected, a reinstall with No preselected.
                If FSO.FolderExists(txtInstDirectory.Text) = True Then

                    If gblnAddOnUpDate01BereitsInstalliert = False Then
                        If UCase(gstrAddOnSprache) = "DE" Then
                            gvarMsgBoxAntwort = MsgBox("Die Installation von " & gstrAddOnName & " jetzt beginnen?", _
                                                    MsgBoxStyle.YesNo, _
                                                    "Installation ausführen")
                        Else
                            gvarMsgBoxAntwort = MsgBox("Start the installation of " & gstrAddOnName & " now?", _
                                                    MsgBoxStyle.YesNo, _
                                                    "Start installation")
                        End If
                    Else
                        If UCase(gstrAddOnSprache) = "DE" Then
                            gvarMsgBoxAntwort = MsgBox("""" & gstrAddOnName & """" & " wird erneut installiert!", _
                                                    MsgBoxStyle.DefaultButton2 _
                                                    Or MsgBoxStyle.YesNo, _
                                                    "Installation überschreiben?")
                        Else
                            gvarMsgBoxAntwort = MsgBox("""" & gstrAddOnName & """" & " will be restored!", _
                                                    MsgBoxStyle.DefaultButton2 _
                                                    Or MsgBoxStyle.YesNo, _
                                                    "Installation overwrite?")
                        End If
                    End If
                    If gvarMsgBoxAntwort = vbYes Then
                        blnWirklichWiederInstallieren = True
                    Else
                        subConfigEnableRestore()
                        Exit Sub
                    End If

                End If
            End If

            ' The copy goes to gstrAddOnPath, not to the text-box value checked above, and that
            ' global must also be longer than three characters.
            If blnWirklichWiederInstallieren = True And Len(Trim(gstrAddOnPath)) > 3 Then

                lngTimer = Timer()

                If UCase(gstrAddOnSprache) = "DE" Then
                    lblAnzeige.Text = "Installation läuft..."
                    subTextAusgabe("Systemdaten werden ermittelt", True, True)
                Else
                    lblAnzeige.Text = "Installation in progress..."
                    subTextAusgabe("System data are detected", True, True)
                End If

                Dim cQuellverzeichnis As String
                Dim cZielVerzeichnis As String
                Dim lngRCDrive

                lngRCDrive = FSO.GetDrive(FSO.GetDriveName(Strings.Left(gstrAddOnPath, 2)))

                cQuellverzeichnis = CurDir() & "\Usedom_in_den_1920ern UpDate01\"
                cZielVerzeichnis = gstrAddOnPath

                ' Copies the whole source tree into the target. Existing files are overwritten by
                ' CopyFile's default, and nothing already in the target is removed.
                subCopyPath01ToPath02(cQuellverzeichnis, cZielVerzeichnis)

                ' Only when the language is exactly "EN" is the English manual copied over
                ' Manual_UpDate01.pdf in the BStE route folder, replacing the existing file.
                If UCase(gstrAddOnSprache) = "EN" Then
                    If FSO.fileexists(gstrAddOnPath & "\ROUTES\BStE\Manual\Manual_UpDate01_eng.pdf") Then
                        FSO.copyfile(gstrAddOnPath & "\ROUTES\BStE\Manual\Manual_UpDate01_eng.pdf", gstrAddOnPath & "\ROUTES\BStE\Manual_UpDate01.pdf", True)
                    End If
                End If

                ' The counts must be in the globals before gfncWriteDataToRegistry stores them.
                ' The uninstall check later compares the folders against these stored values.
                subInstDateiAnzahlRegistrieren()

                gfncWriteDataToRegistry(gstrAddOnPath, _
                                        UCase(gstrAddOnSeasonSound), _
                                        UCase(gstrAddOnNoLevelCrossSound), _
                                        gstrAddOnOpenRailsPath, _
                                        UCase(gstrAddOnFensterModus), _
                                        UCase(gstrAddOnAlwaysClose), _
                                        UCase(gstrAddOnSprache), _
                                        UCase(gstrAddOnWheelsToSlow), _
                                        gstrMSTSPath, _
                                        gstrRegRootFileAnzahl, _
                                        gstrRegROUTESFileAnzahl, _
                                        gstrRegTRAINS_TRAINSETFileAnzahl, _
                                        gstrRegTRAINS_CONSISTSFileAnzahl, _
                                        gstrRegACTIVITIESFileAnzahl, _
                                        UCase(gstrAddOnSigLightsOff), _
                                        gstrIndexLastORAct)


                ' subTextAusgabe puts each new text at the top of the log, and a text without a
                ' line break runs into the line below it. In German the time therefore lands in
                ' front of the registry line. In English it is written first and lands in front of
                ' the line that was on top before.
                If UCase(gstrAddOnSprache) = "DE" Then
                    subTextAusgabe("Registryeinträge vorgenommen", True, True)
                    subTextAusgabe(Format(Timer - lngTimer, "#00.00") & " Sekunden -> ", False, False)
                Else
                    subTextAusgabe(Format(Timer - lngTimer, "#00.00") & " Seconds -> ", False, False)
                    subTextAusgabe("Registry entries done", True, True)
                End If

                ' Makes both start-menu links and echoes each result to the log.
                subStartLinksAnlegen(True)

                
                subTextAusgabe("", True, False)

                ' blnMitFehler is set only by the error label. gblnMSTSFound chooses between the
                ' two success texts.
                If UCase(gstrAddOnSprache) = "DE" Then
                    If blnMitFehler = False Then
                        If gblnMSTSFound = True Then
                            subTextAusgabe("Installation erfolgreich abgeschlossen", True, False)
                        Else
                            subTextAusgabe("Installation für Open Rails erfolgreich abgeschlossen", True, False)
                        End If
                    Else
                        subTextAusgabe("Während der Installation sind leider Fehler aufgetreten! Die gewählte MSTS Installation entspricht wahrscheinlich nicht dem Standard. Dateien fehlen.", True, False)
                    End If
                Else
                    If blnMitFehler = False Then
                        If gblnMSTSFound = True Then
                            subTextAusgabe("Installation successfully finished", True, False)
                        Else
                            subTextAusgabe("Installation for Open Rails successfully finished", True, False)
                        End If
                    Else
                        subTextAusgabe("While installation errors occured! Maybe the MSTS installation isn't completely?", True, False)
                    End If
                End If
                ' Writes the whole log panel to LogInstUpDate01.txt in the target, replacing an
                ' older copy; subInstDateiAnzahlRegistrieren has already counted this file. File
                ' number 1 is fixed here, so no other file may be open under that number at this
                ' point.
                FileOpen(1, gstrAddOnPath & "LogInstUpDate01.txt", OpenMode.Output, OpenAccess.Write)
                Print(1, txtAusgabe.Text)
                FileClose(1)
                subTextAusgabe("", True, False)
                ' The running program copies itself into the target under gstrAddOnNameEXE,
                ' overwriting an older copy. Desktop links are offered only after that copy
                ' exists, since the program link points to it.
                If FSO.fileexists(CurDir() & "\" & gstrAddOnNameEXE) And _
                    FSO.folderexists(gstrAddOnPath) Then
                    FSO.copyfile(CurDir() & "\" & gstrAddOnNameEXE, gstrAddOnPath & gstrAddOnNameEXE, True)

                    If UCase(gstrAddOnSprache) = "DE" Then
                        gvarMsgBoxAntwort = MsgBox("Verknüpfungen für " & gstrAddOnName & " auf dem Desktop erstellen?", _
                                                MsgBoxStyle.YesNo, _
                                                "Verknüpfungen erstellen?")
                    Else
                        gvarMsgBoxAntwort = MsgBox("Create links on desktop for " & gstrAddOnName & "?", _
                                                MsgBoxStyle.YesNo, _
                                                "Create links?")
                    End If

                    If gvarMsgBoxAntwort = vbYes Then
                        subDesktopLnksErstellen()
                    End If
                End If

                ' After a first install, the saved _last states are replaced. The
                ' subConfigEnableRestore at the end then brings up the installed layout: path box
                ' and path buttons disabled, all other controls enabled.
                If gblnAddOnUpDate01BereitsInstalliert = False Then
                    gblnAddOnUpDate01BereitsInstalliert = True

                    goptDeutschEnabled_last = True
                    goptEnglischEnabled_last = True
                    gcmdCloseEnabled_last = True
                    gcmdDefaultFolderEnabled_last = False
                    gcmdSuchenEnabled_last = False
                    gtxtInstDirectoryEnabled_last = False
                    gcmdInstalliereEnabled_last = True
                    gcmdDeInstalliereEnabled_last = True
                    gcmdLnkDeskEnabled_last = True
                    gcmdLnkProgEnabled_last = True
                    gcmdMSTSPathEnabled_last = True
                    gcmdORPathEnabled_last = True
                End If

                ' Relabels the main form after the install.
                frmHaupt.subCaptionsHauptForm()
            Else
                ' Reached when the folder did not exist or the user was not asked. Only a short
                ' gstrAddOnPath produces a message here.
                If Len(Trim(gstrAddOnPath)) <= 3 Then
                    If UCase(gstrAddOnSprache) = "DE" Then
                        gvarMsgBoxAntwort = MsgBox("Installationsverzeichnis zu kurz! Geben Sie ein Unterverzeichnis an!", _
                                                    MsgBoxStyle.OkOnly, _
                                               "Installationsverzeichnis falsch!")
                    Else
                        gvarMsgBoxAntwort = MsgBox("Installation path to short! Enter a subfolder!", _
                                                    MsgBoxStyle.OkOnly, _
                                               "Installation path wrong!")
                    End If
                End If
            End If
        End If

        subConfigEnableRestore()
        subTextAusgabeCursorAufNull()
        Exit Sub

cmdInstalliere_Error:
        ' blnCancel is never set in this handler, so every error marks the install as failed. For
        ' the two error numbers treated as a missing file, a line naming strFehler is logged.
        If blnCancel = False Then blnMitFehler = True
        If UCase(gstrAddOnSprache) = "DE" Then
            If Err.Number = 76 Or Err.Number = 53 Then
                subTextAusgabe("Vermisse MSTS-Datei: " & """" & strFehler & """" & ".", True, True)
            End If
        Else
            If Err.Number = 76 Or Err.Number = 53 Then
                subTextAusgabe("Miss MSTS-file: " & """" & strFehler & """" & ".", True, True)
            End If
        End If

        Resume Next
    End Sub
    ''' <summary>
    ''' Both start-menu links go under Programs\syririo\&lt;gstrAddOnOriginalName&gt;.
    ''' </summary>
    Private Sub subStartLinksAnlegen(ByVal blnMitEcho As Boolean)
        ' The program link points at gstrAddOnNameEXE in gstrAddOnPath and is named
        ' gstrAddOnNameEXEPur. The second link points at Manual_UpDate01.pdf in the route folder
        ' gstrAddOnNameROUTE and is named "Manual " plus gstrAddOnName. Both pass blnMitEcho on,
        ' so the same call serves the install and the link button.
        subStartProgLnkErstellen(gstrAddOnPath, gstrAddOnNameEXE, "syririo\" & gstrAddOnOriginalName, gstrAddOnNameEXEPur, "", "", blnMitEcho)
        subStartProgLnkErstellen(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\", "Manual_UpDate01.pdf", "syririo\" & gstrAddOnOriginalName, "Manual " & gstrAddOnName, "", "", blnMitEcho)
    End Sub
    ''' <summary>
    ''' Copies Path01 into Path02 recursively; both must end in a backslash because names are
    ''' appended directly. Subfolders are handled before the files of the folder itself. This works
    ''' because subCreateFolder builds every missing level of a path, the parent included.
    ''' </summary>
    Private Sub subCopyPath01ToPath02(ByVal Path01 As String, ByVal Path02 As String)
        Dim FSO As Object

        Dim objFolder As Object
        Dim objSubfolder As Object
        Dim objFiles As Object

        FSO = CreateObject("Scripting.FileSystemObject")
        objFolder = FSO.Getfolder(Path01)

        objSubfolder = objFolder.SubFolders

        Dim blnIsFolder As Boolean

        If Not FSO.FolderExists(Path01) Then
            If UCase(gstrAddOnSprache) = "DE" Then
                MsgBox(Path01, _
                       MsgBoxStyle.OkOnly, _
                       "Kann Quell-Pfad nicht finden!")
            Else
                MsgBox(Path01, _
                       MsgBoxStyle.OkOnly, _
                       "Source path not found!")
            End If
        Else
            Dim objOrdner As Object
            ' The recursion is depth-first. For S\A\B, the files of S\A\B are copied first, then
            ' those of S\A, then those of S.
            For Each objOrdner In objSubfolder
                subCopyPath01ToPath02(Path01 & objOrdner.name & "\", _
                                      Path02 & objOrdner.name & "\")
            Next
            If FSO.FolderExists(Path01) Then
                blnIsFolder = True
                ' blnIsFolder is passed ByRef. If Path02 has to be created, it becomes
                ' subCreateFolder's success flag, and files are copied only when that call created
                ' the last level. If Path02 already existed, it stays True.
                If Not FSO.FolderExists(Path02) Then
                    subCreateFolder(Path02, blnIsFolder)
                End If
                If blnIsFolder Then
                
                    Dim lngTimer

                    lngTimer = Timer
                    If UCase(gstrAddOnSprache) = "DE" Then
                        ' Logs the target relative to gstrAddOnPath, starting at its trailing
                        ' backslash. For example, base "D:\Addon\" (9 characters) and
                        ' "D:\Addon\ROUTES\" give "\ROUTES\".
                        subTextAusgabe("Kopiere " & Mid(Path02, Len(gstrAddOnPath)), True, True)
                    Else
                        subTextAusgabe("Copy " & Mid(Path02, Len(gstrAddOnPath)), True, True)
                    End If

                    objFolder = FSO.getFolder(Path01)
                    objFiles = objFolder.Files
                    Dim objDatei As Object
                    For Each objDatei In objFiles
                        ' CopyFile is called without its overwrite argument, whose default
                        ' replaces an existing target file.
                        FSO.CopyFile(Path01 & objDatei.name, Path02 & objDatei.name)
                    Next
                    If UCase(gstrAddOnSprache) = "DE" Then
                        ' Written without a line break, so it joins the "Copy" line in front of
                        ' it, e.g. "01.25 Seconds -> <time>: Copy \ROUTES\". The format "#00.00"
                        ' gives at least two digits before the point.
                        subTextAusgabe(Format(Timer - lngTimer, "#00.00") & " Sekunden -> ", False, False)
                    Else
                        subTextAusgabe(Format(Timer - lngTimer, "#00.00") & " Seconds -> ", False, False)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears any selection and puts the caret at position 0, where subTextAusgabe adds the newest
    ''' line.
    ''' </summary>
    Private Sub subTextAusgabeCursorAufNull()
        txtAusgabe.SelectionLength = 0
        txtAusgabe.SelectionStart = 0
    End Sub
    ''' <summary>
    ''' Counts the installed files in the root and in four subfolders and stores each count in the
    ''' global that gfncWriteDataToRegistry saves. fncCheckIfAddOnPathIsMSTSPath later counts the
    ''' same folders and compares.
    ''' </summary>
    Private Sub subInstDateiAnzahlRegistrieren()

        Dim FSO = CreateObject("Scripting.FileSystemObject")
        subLiesDateiFeld(gstrAddOnPath, True, "")
        ' The install log and the program's copy are written after this count, so they are
        ' counted here when they are not there yet.
        If Not FSO.FileExists(gstrAddOnPath & "LogInstUpDate01.txt") Then gintArrDateiAnzahl += 1
        If Not FSO.FileExists(gstrAddOnPath & gstrAddOnNameEXE) And FSO.FileExists(CurDir() & "\" & gstrAddOnNameEXE) Then gintArrDateiAnzahl += 1
        ' Assigning the Integer count to a String global stores its text, so 14 becomes "14". The
        ' uninstall check reads it back with Val.
        gstrRegRootFileAnzahl = gintArrDateiAnzahl
        subLiesDateiFeld(gstrAddOnPath & "ROUTES", True, "")
        gstrRegROUTESFileAnzahl = gintArrDateiAnzahl
        subLiesDateiFeld(gstrAddOnPath & "TRAINS\TRAINSET", True, "")
        gstrRegTRAINS_TRAINSETFileAnzahl = gintArrDateiAnzahl
        subLiesDateiFeld(gstrAddOnPath & "TRAINS\CONSISTS", True, "")
        gstrRegTRAINS_CONSISTSFileAnzahl = gintArrDateiAnzahl
        subLiesDateiFeld(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\ACTIVITIES", True, "")
        gstrRegACTIVITIESFileAnzahl = gintArrDateiAnzahl
    End Sub
    ''' <summary>
    ''' Copies one file or a wildcard pattern, creating the target folder first. And binds tighter
    ''' than Or, so the test reads: (source file exists and has no "*") or (source folder exists and
    ''' the name has a "*"). blnFileCopySuccess is only ever set to False here, when neither case
    ''' holds.
    ''' </summary>
    Private Sub subCopyFiles(ByVal strQuellDatei, ByVal strZielDatei, ByRef blnFileCopySuccess, ByVal blnOverwrite)
        On Error GoTo subCopyFiles_Error
        Dim FSO

        FSO = CreateObject("Scripting.FileSystemObject")

        If FSO.FileExists(strQuellDatei) And _
        InStr(strQuellDatei, "*") = 0 Or _
        FSO.FolderExists(Strings.Left(strQuellDatei, InStrRev(strQuellDatei, "\"))) And _
        InStr(strQuellDatei, "*") > 0 Then
            If Not FSO.FolderExists(Strings.Left(strZielDatei, InStrRev(strZielDatei, "\"))) Then
                subCreateFolder(Strings.Left(strZielDatei, InStrRev(strZielDatei, "\")), False)
            End If
            ' When overwrite is requested, CopyFile's default replaces an existing target.
            ' Otherwise the copy runs only when the target is missing, so its True flag never has
            ' anything to replace.
            If blnOverwrite <> False Then
                FSO.CopyFile(strQuellDatei, strZielDatei)
            Else
                If Not FSO.FileExists(strZielDatei) Then
                    FSO.CopyFile(strQuellDatei, strZielDatei, True)
                End If
            End If
        Else
            blnFileCopySuccess = False
        End If
        Exit Sub
subCopyFiles_Error:
        'Kopierfehler. Es sind vermutlich nicht alle MSTS-ADDONS installiert!"

        Debug.Print(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Creates every missing folder along strPath, one level at a time. The path must contain a
    ''' backslash and have a colon in position 2, otherwise nothing happens. blnSuccess ends True
    ''' only when this call created the last level, and stays False when that folder already
    ''' existed.
    ''' </summary>
    Private Sub subCreateFolder(ByVal strPath, ByRef blnSuccess)
       
        blnSuccess = False

        On Error GoTo subCreateFolder_Error

        Dim FSO = CreateObject("Scripting.FileSystemObject")

        strPath = Trim(strPath)

        If InStr(strPath, "\") > 0 And _
        Mid(strPath, 2, 1) = ":" Then
            If Not Strings.Right(strPath, 1) = "\" Then
                strPath = strPath & "\"
            End If
            Dim intA As Integer
            ' Each backslash past the drive root ends a prefix to create. "D:\a\b" becomes
            ' "D:\a\b\"; then "D:\a\" is created at position 5 and "D:\a\b\" at position 7, which
            ' equals the length and sets blnSuccess.
            For intA = 1 To Len(strPath)
                If Mid(strPath, intA, 1) = "\" And Len(Strings.Left(strPath, intA)) > 3 Then
                    If Not FSO.FolderExists(Strings.Left(strPath, intA)) Then
                        FSO.CreateFolder(Strings.Left(strPath, intA))
                        If intA = Len(strPath) Then
                            blnSuccess = True
                        End If
                    End If
                End If
            Next
        End If
        Exit Sub
' An error shows a German message box with the error text and number, resets blnSuccess and goes
' on with the next level.
subCreateFolder_Error:
        blnSuccess = False
        gvarMsgBoxAntwort = MsgBox("Fehler in Sub:" & vbCr & """subCreateFolder""" & vbCr & vbCr & Err.Description & vbCr & "Fehlernummer: " & Err.Number)
        Resume Next

    End Sub

    Private Sub cmdLnkDesk_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles cmdLnkDesk.Click
        subDesktopLnksErstellen()
    End Sub

    Private Sub cmdLnkProg_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles cmdLnkProg.Click
        ' The same two start-menu links the install creates, with each result echoed to the log.
        subStartLinksAnlegen(True)
    End Sub

    Private Sub cmdSuchen_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles cmdSuchen.Click
        subAddOnPfadWaehlen()
    End Sub
    ''' <summary>
    ''' Opens frmFolder at the current text-box value when that folder exists, and copies a
    ''' confirmed choice into txtInstDirectory. gstrAddOnPath is not changed here.
    ''' </summary>
    Private Sub subAddOnPfadWaehlen()
        Dim FSO = CreateObject("Scripting.FileSystemObject")

        gfrmFolderText = "Wähle das Installationsverzeichnis für " & """" & gstrAddOnName & """"
        ' The tag is cleared here, while the two simulator pickers put into it the file name the
        ' chosen folder must contain.
        gstrfrmFolderTag = ""
        frmFolder.Text1.Text = txtInstDirectory.Text

        If FSO.FolderExists(txtInstDirectory.Text) = True Then
            ' The drive list gets the first three characters, e.g. "D:\" from "D:\Games\Addon\".
            frmFolder.drvLaufwerkListBox.Drive = Strings.Left(txtInstDirectory.Text, 3)
        End If

        If FSO.FolderExists(txtInstDirectory.Text) Then
            frmFolder.Dir1.Path = txtInstDirectory.Text
        End If
        ' Text1 shows the directory list's path. When the typed folder does not exist, Dir1.Path
        ' was not set above and keeps its previous value.
        frmFolder.Text1.Text = frmFolder.Dir1.Path
        frmFolder.ShowDialog(Me)

        If gblnfrmFolderOK = True Then
            txtInstDirectory.Text = gstrfrmFolder
        End If

        ' A result of three characters or fewer, such as "D:\", only triggers a warning; the value
        ' stays in the box.
        If Len(Trim(txtInstDirectory.Text)) <= 3 Then
            If UCase(gstrAddOnSprache) = "DE" Then
                MsgBox("Pfad darf nicht nur Laufwerk sein! Geben Sie ein Unterverzeichnis an.")
            Else
                MsgBox("Path must be more than a drive! You have to select a subfolder.")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates two desktop links through fncCreateShortCut, which appends ".lnk": one to the
    ''' installed program under gstrAddOnName, one to the route's Manual_UpDate01.pdf under a fixed
    ''' name. gstrAddOnPath must end in a backslash for both target paths.
    ''' </summary>
    Public Sub subDesktopLnksErstellen()
        Dim strAddon As String
        Dim lnkMainName As String

        strAddon = gstrAddOnPath & gstrAddOnNameEXE
        lnkMainName = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & gstrAddOnName
        fncCreateShortCut(strAddon, lnkMainName, "", "Starte " & """" & gstrAddOnName & """")

        strAddon = gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\Manual_UpDate01.pdf"
        lnkMainName = My.Computer.FileSystem.SpecialDirectories.Desktop & "\Manual Usedom in den 1920ern UpDate01"
        fncCreateShortCut(strAddon, lnkMainName, "", "pdf-Handbuch")
    End Sub
    ''' <summary>
    ''' Moves the link Programs\&lt;strLinkName&gt;\&lt;strLinkName&gt;.lnk into the existing
    ''' Programs subfolder strPathVerschiebe, then deletes the old folder. Nothing happens unless
    ''' both the link and the target folder exist, and any error skips to the next statement.
    ''' </summary>
    Public Sub subStartProgLnkVerschiebenUndKill(ByVal strLinkName, ByVal strPathVerschiebe)
        On Error GoTo subStartProgLnkKill_Error

        ' The trailing backslash makes MoveFile treat the destination as a folder, so the link
        ' keeps its file name.
        If Strings.Right(strPathVerschiebe, 1) <> "\" Then
            strPathVerschiebe = strPathVerschiebe & "\"
        End If
        Dim FSO = CreateObject("Scripting.FileSystemObject")
        Dim WshShell = CreateObject("WScript.Shell")
        Dim Verzeichnis As String

        ' The Programs folder comes from WScript.Shell's SpecialFolders and gets a trailing
        ' backslash so names can be appended.
        Verzeichnis = WshShell.SpecialFolders("Programs")
        If Strings.Right(Verzeichnis, 1) <> "\" Then Verzeichnis = Verzeichnis & "\"

        If FSO.FileExists(Verzeichnis & strLinkName & "\" & strLinkName & ".lnk") Then
            If FSO.FolderExists(Verzeichnis & strPathVerschiebe) Then
                FSO.MoveFile(Verzeichnis & strLinkName & "\" & strLinkName & ".lnk", Verzeichnis & strPathVerschiebe)
                FSO.DeleteFolder(Verzeichnis & strLinkName)
            End If
        End If
        WshShell = Nothing
        Exit Sub
subStartProgLnkKill_Error:
        Resume Next
    End Sub
    ''' <summary>
    ''' Creates one start-menu link named strLinkName under the Programs folder. It goes into the
    ''' subfolder strAddOnName when that exists or can be made, otherwise directly into Programs.
    ''' The link targets strAddOnPath &amp; strAddOnNameEXE and uses strAddOnPath as its working
    ''' directory, so strAddOnPath must end in a backslash.
    ''' </summary>
    Public Sub subStartProgLnkErstellen(ByVal strAddOnPath As String, _
                                        ByVal strAddOnNameEXE As String, _
                                        ByVal strAddOnName As String, _
                                        ByVal strLinkName As String, _
                                        ByVal FileDescription As String, _
                                        ByVal HotKey As String, _
                                        ByVal blnMitEcho As Boolean)
        Dim FSO = CreateObject("Scripting.FileSystemObject")
        Dim strAddonLinkPath As String
        Dim lnkName As String
        Dim TargetPath As String
        Dim STARTDescription As String
        Dim strHotKey As String
        Dim WshShell = CreateObject("WScript.Shell")
        Dim strVerzeichnis As String

        strVerzeichnis = WshShell.SpecialFolders("Programs")
        If Not Strings.Right(strVerzeichnis, 1) = "\" Then strVerzeichnis = strVerzeichnis & "\"

        ' strAddOnName may span several levels, e.g. "syririo\<name>", and subCreateFolder creates
        ' each missing one.
        If Not FSO.FolderExists(strVerzeichnis & strAddOnName & "\") Then
            subCreateFolder(strVerzeichnis & strAddOnName & "\", False)
        End If
        If FSO.FolderExists(strVerzeichnis & strAddOnName & "\") Then
            strVerzeichnis = strVerzeichnis & strAddOnName & "\"
        End If

        WshShell = Nothing

        strAddonLinkPath = strAddOnPath & strAddOnNameEXE

        lnkName = strLinkName & ".lnk"
        TargetPath = strAddOnPath
        STARTDescription = FileDescription
        strHotKey = ""

        ' fncCreateLink shows its own box before returning False. The failure line is logged even
        ' when blnMitEcho is False; the success line is logged only with it.
        If fncCreateLink(strAddonLinkPath, strVerzeichnis & lnkName, _
                      "", STARTDescription, TargetPath, strHotKey) Then
            If blnMitEcho Then
                If UCase(gstrAddOnSprache) = "DE" Then
                    ' Mid with Len - 4 strips ".lnk" for display, so "Manual X.lnk" gives "Manual
                    ' X".
                    subTextAusgabe("Startmenu-Verknüpfung für " & """" & Mid(lnkName, 1, Len(lnkName) - 4) & """" & " erstellt", True, True)
                Else
                    subTextAusgabe("Start menu link for " & """" & Mid(lnkName, 1, Len(lnkName) - 4) & """" & " created", True, True)
                End If
            End If
        Else
            If UCase(gstrAddOnSprache) = "DE" Then
                subTextAusgabe("Startmenu-Verknüpfung für " & """" & Mid(lnkName, 1, Len(lnkName) - 4) & """" & " nicht möglich!", True, True)
            Else
                subTextAusgabe("Start menu link for " & """" & Mid(lnkName, 1, Len(lnkName) - 4) & """" & " NOT created!", True, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates or overwrites the shortcut file sLinkName through WScript.Shell; sLinkName must
    ''' include the .lnk extension. Returns True after Save. After any error it shows an information
    ''' box and returns False.
    ''' </summary>
    Public Function fncCreateLink( _
        ByVal sFile As String, _
        ByVal sLinkName As String, _
        Optional ByVal sParameter As String = "", _
        Optional ByVal sComment As String = "", _
        Optional ByVal sWorkingDir As String = "", _
        Optional ByVal sHotKey As String = "") As Boolean

        On Error GoTo exit_Err

        Dim oWS As Object
        Dim oLE As Object

        oWS = CreateObject("WScript.Shell")
        oLE = oWS.CreateShortCut(sLinkName)

        ' The shortcut object only holds the settings in memory; Save is the step that writes the
        ' .lnk file.
        With oLE
            .TargetPath = sFile
            .WorkingDirectory = sWorkingDir
            .Arguments = sParameter
            .Description = sComment
            .HotKey = sHotKey
            .Save()
        End With

        oLE = Nothing
        oWS = Nothing

        Return True
      
exit_Err:
        fncCreateLink = False
        Dim strLbr As String = vbLf & vbCrLf & vbCr
        If UCase(gstrAddOnSprache) = "DE" Then
            MessageBox.Show("Die Startmenu-Verknüpfung: " & strLbr & sLinkName & strLbr & " konnte nicht erstellt werden!", _
                                "Verknüpfung nicht möglich!", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
        Else
            MessageBox.Show("Can't create start menu link: " & strLbr & sLinkName, _
                                "Start menu link not possible!", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
        End If
    End Function
    ''' <summary>
    ''' Creates a desktop shortcut at ShortCutLink plus ".lnk" pointing at ShortCutUrsprung, logs
    ''' its short name and returns True. Any exception shows a box and returns False, so the caller
    ''' gets no exception.
    ''' </summary>
    Public Function fncCreateShortCut(ByVal ShortCutUrsprung As String, _
                        ByVal ShortCutLink As String, _
                        ByVal ShortCutKey As String, _
                        ByVal ShortCutDescription As String) As Boolean

        Dim WSH As Object
        Dim NewShortcut As Object
        Dim SPos As Integer
        Dim sn As String
        Dim Erfolgreich As Boolean

        Try
            WSH = CreateObject("WScript.Shell")

            NewShortcut = WSH.CreateShortcut(ShortCutLink & ".lnk")

            NewShortcut.TargetPath = ShortCutUrsprung
            NewShortcut.WindowStyle = 1
            NewShortcut.Hotkey = ShortCutKey
            NewShortcut.Description = ShortCutDescription

            NewShortcut.Save()

            sn = ShortCutLink
            ' Takes the part after the last backslash for the log, so "D:\Desk\Manual X" gives
            ' "Manual X". A path that ends in a backslash, or has none, is logged whole.
            If (InStr(sn, "\") > 0 And Mid(sn, Len(sn), 1) <> "\") Then
                SPos = InStrRev(sn, "\")
                If (SPos <= Len(ShortCutLink)) Then sn = Mid(ShortCutLink, SPos + 1)
            End If
            If UCase(gstrAddOnSprache) = "DE" Then
                subTextAusgabe("Desktop-Verknüpfung für " & """" & sn & """" & " erstellt", True, True)
            Else
                subTextAusgabe("Desktop link for " & """" & sn & """" & " created", True, True)
            End If
            Erfolgreich = True

        Catch e As Exception
            If UCase(gstrAddOnSprache) = "DE" Then
                MessageBox.Show("Die Desktop-Verknüpfung konnte nicht erstellt werden!", _
                                    "Verknüpfung nicht möglich!", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
            Else
                MessageBox.Show("Can't create desktop link!", _
                                    "Desktop link not possible!", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
            End If
            Erfolgreich = False
        End Try

        Return Erfolgreich
    End Function
    ''' <summary>
    ''' Deletes a desktop file by name; strLinkName must include ".lnk". The result of fncKillFile
    ''' does not change anything here.
    ''' </summary>
    Public Sub subDesktopLnkKill(ByVal strLinkName)
        Dim FSO = CreateObject("Scripting.FileSystemObject")
        Dim strDesktopPath As String

        strDesktopPath = My.Computer.FileSystem.SpecialDirectories.Desktop

        If fncKillFile(strDesktopPath & "\" & strLinkName) Then
        Else
            If UCase(gstrAddOnSprache) = "DE" Then
            Else
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes the manual link in the Programs subfolder gcstrAddOnRegKey\gstrAddOnName, but only
    ''' when gstrAddOnName is not empty and that link exists. Otherwise a box says the link was not
    ''' found.
    ''' </summary>
    Public Sub subStartProgLnkKill()
        Dim FSO = CreateObject("Scripting.FileSystemObject")
        Dim strProgrammverzeichnis As String
        ' SpecialDirectories.Programs has no trailing backslash, so one is inserted before each
        ' name below.
        strProgrammverzeichnis = My.Computer.FileSystem.SpecialDirectories.Programs

        Dim blnLnkExistiert As Boolean = gstrAddOnName > ""

        If blnLnkExistiert And _
            (FSO.fileexists(strProgrammverzeichnis & "\" & gcstrAddOnRegKey & "\" & gstrAddOnName & "\Manual Usedom in den 1920ern.lnk")) Then

            FSO.DeleteFile(strProgrammverzeichnis & "\" & gcstrAddOnRegKey & "\" & gstrAddOnName & "\Manual Usedom in den 1920ern.lnk")
        Else
            If UCase(gstrAddOnSprache) = "DE" Then
                MsgBox("Startmenu-Verknüpfung wurde nicht gefunden und konnte daher nicht gelöscht werden!")
            Else
                MsgBox("Startmenu link not found and could therefore not be deleted!")
            End If
        End If


    End Sub
    ''' <summary>
    ''' Deletes a file, then waits with DoEvents until it is really gone. It returns True also when
    ''' the file did not exist. On an error it waits three seconds by spinning on Timer and returns
    ''' False.
    ''' </summary>
    Public Function fncKillFile(ByVal strPfadUndName As String) As Boolean
        On Error GoTo fncKillFile_Error
        Dim FSO = CreateObject("Scripting.FileSystemObject")
        If FSO.FileExists(strPfadUndName) Then
            FSO.DeleteFile(strPfadUndName)
            Do While FSO.FileExists(strPfadUndName)
                Application.DoEvents()
            Loop
        End If
        Return True
fncKillFile_Error:
        fncKillFile = False
        If UCase(gstrAddOnSprache) = "DE" Then
        Else
        End If
        Dim TimerWert
        TimerWert = Timer
        Do While Timer - TimerWert < 3
        Loop
    End Function
    ''' <summary>
    ''' Adds a text to the top of txtAusgabe, so the newest entry comes first. With blnZeitStempel
    ''' the current date and time are prefixed. With blnZeilenumbruch a line break separates it from
    ''' the older text; without it, the new text runs into the top line. Refresh and DoEvents
    ''' repaint at once during long loops and also let clicks on enabled controls be handled
    ''' mid-operation, so install and uninstall disable the controls first.
    ''' </summary>
    Private Sub subTextAusgabe(ByVal strText, ByVal blnZeilenumbruch, ByVal blnZeitStempel)
        If blnZeitStempel Then
            strText = CStr(DateTime.Now) & ": " & strText
        End If
        If blnZeilenumbruch Then
            txtAusgabe.Text = vbCrLf & txtAusgabe.Text
        End If
        txtAusgabe.Text = strText & txtAusgabe.Text
        txtAusgabe.Refresh()
        Me.Refresh()
        Application.DoEvents()
    End Sub
End Class
