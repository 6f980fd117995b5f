''' <summary>
''' What Main sets before and after the licence check, on a stick folder and an add-on folder of the
''' test's own (below the working folder, as the program's drive-letter paths resolve here).
''' </summary>
Friend Module basUmgebung
    Friend ReadOnly gstrBasis As String = Directory.GetCurrentDirectory()

    ''' <summary>A fresh folder of the test's own; returns its Windows form, ending in "\".</summary>
    Friend Function NeuerOrdner(strName As String) As String
        Dim strOrdner = Path.Combine(gstrBasis, "C:", "Versuch", strName.Replace("\"c, "/"c))
        If Directory.Exists(strOrdner) Then Directory.Delete(strOrdner, True)
        Directory.CreateDirectory(strOrdner)
        Return "C:\Versuch\" & strName & "\"
    End Function

    Friend Function Echt(strPfad As String) As String
        Return Path.Combine(gstrBasis, strPfad.Replace("\"c, "/"c))
    End Function

    Friend Sub Schreibe(strPfad As String, strInhalt As String)
        Directory.CreateDirectory(Path.GetDirectoryName(Echt(strPfad)))
        File.WriteAllText(Echt(strPfad), strInhalt)
    End Sub

    ''' <summary>Globals as Main sets them, behind the check: stick, add-on and settings file.</summary>
    Friend Sub HinterDerPruefung(strName As String, Optional strEinstellungen As String = Nothing)
        Directory.SetCurrentDirectory(gstrBasis)
        Dim strStick = NeuerOrdner(strName & "\Stick")
        Directory.CreateDirectory(Echt(strStick & "Daten"))
        gstrUSBStickPath = Echt(strStick)
        gstrAddOnNameROUTE = "BStE" : gstrAddOnTRKDatei = "BStE.trk"
        gstrAddOnName = "Usedom in den 1920ern UpDate01" : gstrAddOnOriginalName = "Usedom in den 1920ern"
        gstrAddOnNameEXEPur = "EvroTo" : gstrAddOnNameEXE = "EvroTo.exe"
        gstrFrmHauptText = Chr(34) & gstrAddOnName & Chr(34) & "  Start"
        gstrAddOnPath = "C:\Versuch\" & strName & "\AddOn\" : gstrAddOnDefaultPath = gstrAddOnPath
        gcstrAddOnRegKey = "syririo"
        gstrAddOnSeasonSound = "Sommer" : gstrAddOnNoLevelCrossSound = "AUS" : gstrAddOnOpenRailsPath = ""
        gstrAddOnAlwaysClose = "AUS" : gstrAddOnFensterModus = "EIN" : gstrAddOnSprache = "DE"
        gstrAddOnWheelsToSlow = "AUS" : gstrAddOnSigLightsOff = "AUS" : gstrMSTSPath = ""
        gstrRegRootFileAnzahl = "" : gstrRegROUTESFileAnzahl = "" : gstrRegTRAINS_TRAINSETFileAnzahl = ""
        gstrRegTRAINS_CONSISTSFileAnzahl = "" : gstrRegACTIVITIESFileAnzahl = "" : gstrIndexLastORAct = "0"
        gclrbackFarbe = &HD8C9AF : gclrFarbeGrau = &HC8D0D4
        gblnAddOnBereitsInstalliert = False : gblnAddOnUpDate01BereitsInstalliert = False
        gblnAusstiegNachDeinstallation = False : gintTrainInstanzenZaehler = 0 : gintAppZaehler = 0
        If strEinstellungen IsNot Nothing Then Schreibe(strStick & "Daten\BStE.ini", strEinstellungen)
    End Sub

    ''' <summary>An installed add-on: the route's .trk and the update's trainset folder.</summary>
    Friend Sub AddOnAnlegen()
        Schreibe(gstrAddOnPath & "ROUTES\BStE\BStE.trk", New String("x"c, 60))
        Directory.CreateDirectory(Echt(gstrAddOnPath & "TRAINS\TRAINSET\BStE-BR74-8_Jm"))
    End Sub

    Friend Function Einstellungen() As String
        Return File.ReadAllText(Echt(gstrUSBStickPath & "Daten\BStE.ini"))
    End Function
End Module

Friend Module basFaden
    ''' <summary>The program's default forms (its My.Forms) on this thread.</summary>
    Friend ReadOnly Property Formen As Global.EvroTo.My.MyProject.MyForms
        Get
            Return Global.EvroTo.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>A click as the user's: Control.OnClick (a check box toggles itself, then raises Click).</summary>
    Friend Sub Klick(objControl As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(objControl, {EventArgs.Empty})
    End Sub

    ''' <summary>Runs a test's body on a thread of its own, so it gets fresh default forms (My.Forms).</summary>
    Friend Sub AufEigenemFaden(objAblauf As Action)
        Dim objFehler As Exception = Nothing
        Dim objFaden As New Threading.Thread(Sub()
                                                 Try
                                                     Beantworten()
                                                     objAblauf()
                                                     Beenden()
                                                 Catch ex As Exception
                                                     objFehler = ex
                                                 End Try
                                             End Sub)
        objFaden.SetApartmentState(Threading.ApartmentState.STA)
        objFaden.Start()
        objFaden.Join()
        If objFehler IsNot Nothing Then Throw New Exception(objFehler.Message, objFehler)
    End Sub
End Module

Friend Module basSimulatoren
    ''' <summary>The simulator stand-ins of stubs/simulators.</summary>
    Friend Function Simulator(strName As String) As String
        Return Path.GetFullPath(Path.Combine(gstrBasis, "..", "stubs", "simulators", strName))
    End Function

    ''' <summary>Waits up to 10 seconds for the lines a simulator stand-in recorded.</summary>
    Friend Function Aufgezeichnet(strDatei As String) As String()
        For i = 1 To 100
            If File.Exists(strDatei) AndAlso File.ReadAllText(strDatei).EndsWith(vbLf) Then Return File.ReadAllLines(strDatei)
            Threading.Thread.Sleep(100)
        Next
        Return {}
    End Function

    ''' <summary>Closes the simulator windows the train.exe stand-in opened.</summary>
    Friend Sub SimulatorFensterSchliessen()
        For Each objProzess In Process.GetProcessesByName("xmessage")
            objProzess.Kill()
            objProzess.WaitForExit()
        Next
    End Sub
End Module
