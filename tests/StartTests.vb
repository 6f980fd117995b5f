''' <summary>The start (basMain.Main and its licence check), the language window and quitting.</summary>
Public Class StartTests
    <Fact>
    Public Sub Start_ohne_originalen_Stick_meldet_es_und_endet()
        ' Main ends with End, so it runs in a child process. Without the original stick, it prints
        ' the stick-not-found dialog and exits with code 0.
        Dim objKind = ImKind("Start")
        Assert.Contains("Dialog: USB-Stick nicht gefunden!", objKind.Ausgabe)
        Assert.Equal(0, objKind.Code)
    End Sub

    <Fact>
    Public Sub Lizenzpruefung_findet_keinen_Stick_und_keine_Seriennummer_in_fremder_Datei()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Lizenz")
                            Dim objSerie As Object = "vorher"
                            ' When no stick is found, the result is empty and the serial argument
                            ' keeps its earlier value.
                            Assert.Equal("", gfncstrUSBStickGefunden(objSerie))
                            Assert.Equal("vorher", objSerie)

                            dblAbWelchemByte = 100
                            gstrOBTEDEXStickSeriennummerCrypt = New class_rss_crypt().Codieren("1234", gcstrKryptKonstante)
                            ' The start file holds only "x" characters. Nothing read from it at
                            ' byte 100 can match the coded serial "1234", so the check must return
                            ' False.
                            Schreibe(gstrUSBStickPath & "OBTEDEX-Start.exe", New String("x"c, 400))
                            Assert.False(gfncblnOBTEDEXStartExeSeriennummer(gstrUSBStickPath & "OBTEDEX-Start.exe"))
                        End Sub)
    End Sub

    <Fact>
    Public Sub Sprachwahl_Englisch_setzt_EN_und_die_Marke()
        AufEigenemFaden(Sub()
                            HinterDerPruefung("Sprache")
                            ' Cleared first, so the test shows that the language window sets it.
                            gblnSpracheGewaehlt = False
                            Antworte(Of frmSprache)(Sub(f)
                                                       f.optEnglisch.Checked = True
                                                       f.cmdOK.PerformClick()
                                                   End Sub)
                            Formen.frmSprache.ShowDialog()
                            Assert.Equal("EN", gstrAddOnSprache)
                            Assert.True(gblnSpracheGewaehlt)
                        End Sub)
    End Sub

    <Fact>
    Public Sub Ende_speichert_die_Optionen()
        ' Quitting ends the process, so it runs as a child. The winter sound and "always close"
        ' options clicked there must be saved to the stick's settings file in tab-separated form.
        Dim objKind = ImKind("Ende")
        Assert.Equal(0, objKind.Code)
        Dim strEinstellungen = File.ReadAllText(Echt("C:\Versuch\Ende\Stick\Daten\BStE.ini"))
        Assert.Contains("SeasonSound" & vbTab & "->" & vbTab & "WINTER", strEinstellungen)
        Assert.Contains("AlwaysClose" & vbTab & "->" & vbTab & "EIN", strEinstellungen)
    End Sub
End Class
