''' <summary>The file and settings routines the jobs rest on (basMain, basRSS).</summary>
Public Class DateiTests
    <Fact>
    Public Sub LiesDateiFeld_Ordner_zuerst_dann_Dateien_mit_dem_Suffix()
        HinterDerPruefung("Feld")
        Dim strOrdner = NeuerOrdner("Feld\Liste")
        Directory.CreateDirectory(Echt(strOrdner & "Zwei"))
        Directory.CreateDirectory(Echt(strOrdner & "eins"))
        Schreibe(strOrdner & "b.act", "")
        Schreibe(strOrdner & "A.act", "")
        Schreibe(strOrdner & "c.txt", "")

        ' With True the folders come first, then only the files ending in the suffix, each group
        ' in name order without regard to case; the names start at index 1, and gintArrDateiAnzahl
        ' counts them.
        subLiesDateiFeld(strOrdner, True, ".act")
        Assert.Equal(4, gintArrDateiAnzahl)
        Assert.Equal({Nothing, "eins", "Zwei", "A.act", "b.act"}, gstrArrDateiNamen)

        ' False leaves the folders out, and an empty suffix admits every file, c.txt included.
        subLiesDateiFeld(strOrdner, False, "")
        Assert.Equal(3, gintArrDateiAnzahl)
        Assert.Equal({Nothing, "A.act", "b.act", "c.txt"}, gstrArrDateiNamen)
    End Sub

    <Fact>
    Public Sub Einstellungen_Hin_und_zurueck_leere_Werte_bleiben_Schluessel_ohne_Gross_Klein()
        HinterDerPruefung("Einstellungen")
        gfncWriteDataToRegistry("C:\Addon\", "WINTER", "EIN", "", "AUS", "EIN", "EN", "AUS", "C:\MSTS\", "20", "1", "5", "3", "7", "EIN", "2")
        Assert.Contains("AddOnPath" & vbTab & "->" & vbTab & "C:\Addon\", Einstellungen())
        ' The empty fourth value writes no line, and no OpenRailsPath key appears in the settings.
        Assert.DoesNotContain("OpenRailsPath", Einstellungen())

        Dim strWerte(15) As String
        For i = 0 To 15 : strWerte(i) = "alt" : Next
        ' Reading back fills each ByRef argument; the fourth, having no line, keeps its old value
        ' "alt".
        gsubAddOnGetDataFromRegistry(strWerte(0), strWerte(1), strWerte(2), strWerte(3), strWerte(4), strWerte(5), strWerte(6), strWerte(7), strWerte(8), strWerte(9), strWerte(10), strWerte(11), strWerte(12), strWerte(13), strWerte(14), strWerte(15))
        Assert.Equal({"C:\Addon\", "WINTER", "EIN", "alt", "AUS", "EIN", "EN", "AUS", "C:\MSTS\", "20", "1", "5", "3", "7", "EIN", "2"}, strWerte)

        ' A hand-written file: a key in other case after blanks, a padded value, an empty line, a
        ' key without a value and an unknown key.
        Schreibe(gstrUSBStickPath & "Daten\BStE.ini", "[BStE]" & vbCrLf & "  sprache" & vbTab & "->" & vbTab & " DE " & vbCrLf & vbCrLf & "MSTSPATH->" & vbTab & vbCrLf & "Unbekannt -> x" & vbCrLf)
        gsubAddOnGetDataFromRegistry(strWerte(0), strWerte(1), strWerte(2), strWerte(3), strWerte(4), strWerte(5), strWerte(6), strWerte(7), strWerte(8), strWerte(9), strWerte(10), strWerte(11), strWerte(12), strWerte(13), strWerte(14), strWerte(15))
        ' Keys match without regard to case and values are trimmed; the empty MSTSPATH value
        ' leaves index 8 unchanged.
        Assert.Equal("DE", strWerte(6))
        Assert.Equal("C:\MSTS\", strWerte(8))

        File.Delete(Echt(gstrUSBStickPath & "Daten\BStE.ini"))
        ' With no settings file the call raises nothing and leaves every argument as it was.
        gsubAddOnGetDataFromRegistry(strWerte(0), strWerte(1), strWerte(2), strWerte(3), strWerte(4), strWerte(5), strWerte(6), strWerte(7), strWerte(8), strWerte(9), strWerte(10), strWerte(11), strWerte(12), strWerte(13), strWerte(14), strWerte(15))
        Assert.Equal("DE", strWerte(6))
    End Sub

    <Fact>
    Public Sub Registrywert_Felder_nach_ihrem_Elementtyp()
        Dim objWert As New clsGSRegSetting With {.Setting = New Byte() {1}}
        Assert.Equal(3L, objWert.RegDataType)         'REG_BINARY
        objWert.Setting = New String() {"a"}
        Assert.Equal(7L, objWert.RegDataType)         'REG_MULTI_SZ
        ' Integer and Decimal arrays give 0 as well.
        For Each objFeld In {CObj(New Integer() {1}), New Decimal() {1}}
            objWert.Setting = objFeld
            Assert.Equal(0L, objWert.RegDataType)     'REG_NONE
        Next
    End Sub
End Class
