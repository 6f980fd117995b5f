' Keeps the add-on's settings in a text file named after gstrAddOnNameROUTE in the Daten folder
' under gstrUSBStickPath, one "key -> value" line per setting, and reads two MSTS paths from the
' registry. fncAddOnPathFromRegistry passes the global settings by reference to
' gsubAddOnGetDataFromRegistry, which overwrites only those that the file gives a non-empty value.
' gfncWriteDataToRegistry writes the same key names back. Reader and writer both use file number
' 1, so neither may run while the other holds it open. fncMSTSPathFromRegistry fills two global
' MSTS paths through gfncGetDataFromRegistry.
Option Strict Off
Option Explicit On

Module basRSS

''' <summary>
''' Registry key path read by gfncGetDataFromRegistry, rebuilt from three constants on each call.
''' </summary>
Dim mstrSectionLocal As String

''' <summary>
''' Loads every setting from the file into the globals and returns gstrAddOnPath. A setting that is
''' absent or empty in the file leaves its global unchanged, so with no file this returns whatever
''' gstrAddOnPath already held.
''' </summary>
Public Function fncAddOnPathFromRegistry()
On Error GoTo fncAddOnPathFromRegistry_Error


    Call gsubAddOnGetDataFromRegistry(gstrAddOnPath, gstrAddOnSeasonSound, gstrAddOnNoLevelCrossSound, gstrAddOnOpenRailsPath, gstrAddOnFensterModus, gstrAddOnAlwaysClose, gstrAddOnSprache, gstrAddOnWheelsToSlow, gstrMSTSPath, gstrRegRootFileAnzahl, gstrRegROUTESFileAnzahl, gstrRegTRAINS_TRAINSETFileAnzahl, gstrRegTRAINS_CONSISTSFileAnzahl, gstrRegACTIVITIESFileAnzahl, gstrAddOnSigLightsOff, gstrIndexLastORAct)

    fncAddOnPathFromRegistry = gstrAddOnPath
   

On Error GoTo 0
Exit Function

fncAddOnPathFromRegistry_Error:

  MsgBox("Fehler in Function:" & vbCr & Chr(34) & "fncAddOnPathFromRegistry" & Chr(34) & vbCr & vbCr & Err.Description & vbCr & "Fehlernummer: " & CStr(Err.Number))
    ' Resume Next goes on after the failed call, so once the message is closed the function still
    ' returns the current gstrAddOnPath.
    Resume Next

End Function
''' <summary>
''' Parses the settings file into the sixteen ByRef outputs, in the same order as the key names
''' below. Errors are passed on to the caller rather than shown here.
''' </summary>
Public Sub gsubAddOnGetDataFromRegistry(ByRef strAddOnPath As String, ByRef strAddOnSeasonSound As String, ByRef strAddOnNoLevelCrossSound As String, ByRef strOpenRailsPath As String, ByRef strFensterModus As String, ByRef strAlwaysClose As String, ByRef strSprache As String, ByRef strWheelsToSlow As String, ByRef strMSTSPath As String, ByRef strRegRootFileAnzahl As String, ByRef strRegROUTESFileAnzahl As String, ByRef strRegTRAINS_TRAINSETFileAnzahl As String, ByRef strRegTRAINS_CONSISTSFileAnzahl As String, ByRef strRegACTIVITIESFileAnzahl As String, ByRef strSigLightsOff As String, ByRef strIndexLastORAct As String)
Dim strDateiName As String
Dim strZeile As String
Dim strPart As String
Dim fso
Dim i As Integer
' Index 0 holds the value of the current line; indexes 1 to gcintAddOnRegistryVarAnzahl line up
' with the key names in strArraysInTXT.
Dim strArray(gcintAddOnRegistryVarAnzahl) As String
Dim strArraysInTXT(gcintAddOnRegistryVarAnzahl) As String
On Error GoTo gsubAddOnGetDataFromRegistry_Error
    fso = CreateObject("Scripting.FileSystemObject")

    strArraysInTXT(1) = "AddOnPath"
    strArraysInTXT(2) = "SeasonSound"
    strArraysInTXT(3) = "NoLevelCrossSound"
    strArraysInTXT(4) = "OpenRailsPath"
    strArraysInTXT(5) = "FensterModus"
    strArraysInTXT(6) = "AlwaysClose"
    strArraysInTXT(7) = "Sprache"
    strArraysInTXT(8) = "WheelsToSlow"
    strArraysInTXT(9) = "MSTSPath"
    strArraysInTXT(10) = "RootFileAnzahl"
    strArraysInTXT(11) = "ROUTESFileAnzahl"
    strArraysInTXT(12) = "TRAINS_TRAINSETFileAnzahl"
    strArraysInTXT(13) = "TRAINS_CONSISTSFileAnzahl"
    strArraysInTXT(14) = "ACTIVITIESFileAnzahl"
    strArraysInTXT(15) = "SigLightsOff"
    strArraysInTXT(16) = "IndexLastORAct"

    strDateiName = gstrUSBStickPath & "Daten\" & gstrAddOnNameROUTE & ".ini"

    If fso.fileexists(strDateiName) Then
        ' An empty file is not opened, so all outputs keep their incoming values.
        If fso.getfile(strDateiName).size > 0 Then
            FileOpen(1, strDateiName, OpenMode.Input, OpenAccess.Read)
            Do While Not EOF(1)
                strZeile = LineInput(1)
                ' Lines without "->", such as blank lines or a section header, are skipped.
                If InStr(strZeile, "->") > 0 Then
                    ' The key is the text before the first "->" and the value is the text after
                    ' it, both with tabs removed and trimmed: "Sprache<TAB>-><TAB>DE" gives key
                    ' "Sprache" and value "DE". Tabs inside the value are removed too.
                    strPart = Trim(Replace(Left(strZeile, InStr(strZeile, "->") - 1), vbTab, ""))
                    strArray(0) = Trim(Replace(Mid(strZeile, 2 + InStr(strZeile, "->")), vbTab, ""))
                    ' Keys match case-insensitively. An unknown key matches nothing and is
                    ' ignored, and a key that appears twice keeps its last value.
                    For i = 1 To gcintAddOnRegistryVarAnzahl
                        If UCase(strArraysInTXT(i)) = UCase(strPart) Then
                            strArray(i) = strArray(0)
                        End If
                    Next i
                End If
            Loop
            FileClose(1)
        End If
    End If
    ' An empty string means not found, so the file can only replace a setting with a non-empty
    ' value and never clear it.
    If strArray(1) <> "" Then strAddOnPath = strArray(1)
    If strArray(2) <> "" Then strAddOnSeasonSound = strArray(2)
    If strArray(3) <> "" Then strAddOnNoLevelCrossSound = strArray(3)
    If strArray(4) <> "" Then strOpenRailsPath = strArray(4)
    If strArray(5) <> "" Then strFensterModus = strArray(5)
    If strArray(6) <> "" Then strAlwaysClose = strArray(6)
    If strArray(7) <> "" Then strSprache = strArray(7)
    If strArray(8) <> "" Then strWheelsToSlow = strArray(8)
    If strArray(9) <> "" Then strMSTSPath = strArray(9)
    If strArray(10) <> "" Then strRegRootFileAnzahl = strArray(10)
    If strArray(11) <> "" Then strRegROUTESFileAnzahl = strArray(11)
    If strArray(12) <> "" Then strRegTRAINS_TRAINSETFileAnzahl = strArray(12)
    If strArray(13) <> "" Then strRegTRAINS_CONSISTSFileAnzahl = strArray(13)
    If strArray(14) <> "" Then strRegACTIVITIESFileAnzahl = strArray(14)
    If strArray(15) <> "" Then strSigLightsOff = strArray(15)
    If strArray(16) <> "" Then strIndexLastORAct = strArray(16)
On Error GoTo 0
Exit Sub

gsubAddOnGetDataFromRegistry_Error:
    ' File number 1 is closed before the error goes on to the caller, so the writer can open it.
    FileClose(1)
    ' Err.Raise keeps the original number and description. When called from
    ' fncAddOnPathFromRegistry, the error lands in that function's message box handler.
    Err.Raise(Err.Number, , Err.Description)
End Sub

''' <summary>
''' Fills gstrMSTSRegKeyEXEPath and gstrMSTSRegKeyPath from the registry and returns the latter,
''' which is empty if the value is absent.
''' </summary>
Public Function fncMSTSPathFromRegistry()
    ' ----- Function to determine the MSTS path.
    Dim strEmpty As String
    gfncGetDataFromRegistry(gstrMSTSRegKeyEXEPath, gstrMSTSRegKeyPath, strEmpty, False)
        fncMSTSPathFromRegistry = gstrMSTSRegKeyPath
End Function

''' <summary>
''' Clears both paths, then reads the "EXE Path" and "Path" values under mstrSectionLocal through
''' clsNETRegistry.ReadRegKey into strEXEPath and strPath.
''' </summary>
Public Function gfncGetDataFromRegistry(ByRef strEXEPath As String, ByRef strPath As String, ByRef strNimmMich As String, ByVal blnUseLocalmachine As Boolean) As Boolean
  ' ----- Returns the MSTS definition, Location, EXE Path
    Dim lngSignal As Integer
On Error GoTo gfncGetDataFromRegistry_Error
    Dim HKey As clsGSRegistry.HKeyEnum
    Dim sRcv As String
    Dim sData(2) As String
    Dim sSubKey(2) As String
    strEXEPath = ""
    strPath = ""
    If strEXEPath > "" And strPath > "" Then
        Exit Function
    End If
    mstrSectionLocal = gcstrMSTSRegCategorie & "\" & _
        gcstrMSTSRegAPPLICATIONNAME & "\" & gcstrMSTSRegSECTION
            HKey = clsGSRegistry.HKeyEnum.LocalMachine
            sSubKey(1) = "EXE Path"
            sSubKey(2) = "Path"
        ' Indexes 1 and 2 pair each value name in sSubKey with its result in sData, and a null or
        ' empty read is stored as an empty string.
        For lngSignal = 1 To 2
            sRcv = clsNETRegistry.ReadRegKey("local", mstrSectionLocal, sSubKey(lngSignal))
            If Not String.IsNullOrEmpty(sRcv) Then
                sData(lngSignal) = sRcv
            Else : sData(lngSignal) = ""
            End If
        Next lngSignal
            strEXEPath = sData(1)
            strPath = sData(2)
On Error GoTo 0
Exit Function

gfncGetDataFromRegistry_Error:
   MsgBox("Fehler in Function:" & vbCr & Chr(34) & "gfncGetDataFromRegistry" & Chr(34) & vbCr & vbCr & Err.Description & vbCr & "Fehlernummer: " & CStr(Err.Number))
    ' After the message, Resume Next carries on with the next statement, so the remaining reads
    ' still run.
    Resume Next

End Function
''' <summary>
''' Rewrites the settings file from the sixteen values, pairing each value in strData with its key
''' name in strDaten at the same index.
''' </summary>
Public Function gfncWriteDataToRegistry(strAddOnPath As String, strSeasonSound As String, strNoLevelCrossSound As String, strOpenRailsPath As String, strFensterModus As String, strAlwaysClose As String, strSprache As String, strWheelsToSlow As String, strMSTSPath As String, strRegRootFileAnzahl As String, strRegROUTESFileAnzahl As String, strRegTRAINS_TRAINSETFileAnzahl As String, strRegTRAINS_CONSISTSFileAnzahl As String, strRegACTIVITIESFileAnzahl As String, strSigLightsOff As String, strIndexLastORAct As String)

On Error GoTo gfncWriteDataToRegistry_Error

Dim fso
Dim i As Integer
Dim strDateiName As String
Dim strData(gcintAddOnRegistryVarAnzahl) As Object
Dim strDaten(gcintAddOnRegistryVarAnzahl) As String

    fso = CreateObject("Scripting.FileSystemObject")

    strData(1) = strAddOnPath: strDaten(1) = "AddOnPath"
    strData(2) = strSeasonSound: strDaten(2) = "SeasonSound"
    strData(3) = strNoLevelCrossSound: strDaten(3) = "NoLevelCrossSound"
    strData(4) = strOpenRailsPath: strDaten(4) = "OpenRailsPath"
    strData(5) = strFensterModus: strDaten(5) = "FensterModus"
    strData(6) = strAlwaysClose: strDaten(6) = "AlwaysClose"
    strData(7) = strSprache: strDaten(7) = "Sprache"
    strData(8) = strWheelsToSlow: strDaten(8) = "WheelsToSlow"
    strData(9) = strMSTSPath: strDaten(9) = "MSTSPath"
    strData(10) = strRegRootFileAnzahl: strDaten(10) = "RootFileAnzahl"
    strData(11) = strRegROUTESFileAnzahl: strDaten(11) = "ROUTESFileAnzahl"
    strData(12) = strRegTRAINS_TRAINSETFileAnzahl: strDaten(12) = "TRAINS_TRAINSETFileAnzahl"
    strData(13) = strRegTRAINS_CONSISTSFileAnzahl: strDaten(13) = "TRAINS_CONSISTSFileAnzahl"
    strData(14) = strRegACTIVITIESFileAnzahl: strDaten(14) = "ACTIVITIESFileAnzahl"
    strData(15) = strSigLightsOff: strDaten(15) = "SigLightsOff"
    strData(16) = strIndexLastORAct: strDaten(16) = "IndexLastORAct"

    strDateiName = gstrUSBStickPath & "Daten\" & gstrAddOnNameROUTE & ".ini"

    ' The file is written only if the Daten folder exists. Otherwise a message in German or
    ' English, chosen by gstrAddOnSprache, reports that nothing was saved.
    If fso.FolderExists(gstrUSBStickPath & "Daten\") = True Then
        ' OpenMode.Output replaces the whole file, so a setting not written below is lost from it.
        FileOpen(1, strDateiName, OpenMode.Output, OpenAccess.Write)
        For i = 1 To gcintAddOnRegistryVarAnzahl
            ' Writes "key<TAB>-><TAB>value", the form the reader splits on "->". Empty values are
            ' left out, so reading back leaves those globals unchanged. The extra vbCrLf adds a
            ' blank line, which the reader skips.
            If strData(i) > "" Then PrintLine(1, strDaten(i) & vbTab & "->" & vbTab & strData(i) & vbCrLf)
         Next i
        FileClose(1)
    Else
        If UCase(gstrAddOnSprache) = "DE" Then
            MsgBox("Daten sind auf dem originalen USB-Stick für " & Chr(34) & gstrAddOnName & Chr(34) & " nicht speicherbar!", , "USB-Stick geändert!")
        Else
            MsgBox("Can't save Daten at the original USB stick for " & Chr(34) & gstrAddOnName & Chr(34) & "!", , "USB stick changed!")
        End If
    End If
On Error GoTo 0
Exit Function

gfncWriteDataToRegistry_Error:

    MsgBox("Fehler in Function:" & vbCr & Chr(34) & "gfncWriteDataToRegistry" & Chr(34) & vbCr & vbCr & Err.Description & vbCr & "Fehlernummer: " & CStr(Err.Number))
    Resume Next

End Function
End Module
