''' <summary>
''' Lets the user pick an activity of the current route and passes the choice on through globals. On
''' load, each .act file name from subLiesDateiFeld is parsed by subDatei_Lesen, and kept files go
''' into a table that subArraySort orders by name before the list box is filled. List index n maps
''' to table entry n+1, and both the selection handler and the OK button depend on that. The chosen
''' file name and the list index are written to globals, and Load restores the index the next time
''' the form opens.
''' </summary>
Public Class frmAufgabenListe
    ''' <summary>
    ''' Activity table filled by Load. The first index 1 to 5 holds file name, name, briefing, start
    ''' time and season, and the second index is the entry counted from 1. Field 0 and entry 0 are
    ''' never filled.
    ''' </summary>
    Private mstrArrAufgaben(,) As String

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' List index n is table entry n+1, which is why 1 is added here and in the read below.
        If lstAufgabenListe.SelectedIndex + 1 <= UBound(mstrArrAufgaben, 2) Then

            ' Only the file name is passed on. Load cleared this global, so closing the form
            ' without OK leaves it empty.
            gstrAufgabenDateiNameGewaehlt = mstrArrAufgaben(1, lstAufgabenListe.SelectedIndex + 1)

            gstrIndexLastORAct = lstAufgabenListe.SelectedIndex

        End If

        ' Close raises FormClosed, which stores the selected index again before the form is
        ' disposed.
        Me.Close()
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Runs however the form is closed, so the selected list index is kept even without OK, and
    ''' Load restores it on the next opening.
    ''' </summary>
    Private Sub frmAufgabenListe_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '=========================================================
        'Speichern des Indexes der geöffneten Route
        '=========================================================

        gstrIndexLastORAct = lstAufgabenListe.SelectedIndex
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Rebuilds the list each time the form opens. It reads and filters the activity files, sorts
    ''' them by name, fills the list box and restores the previous selection, which fires the
    ''' selection handler and fills the detail fields.
    ''' </summary>
    Private Sub frmAufgabenListe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '=========================================================
        'Erscheinungsbild des Formulars einblenden
        '=========================================================

        Me.BackColor = ColorTranslator.FromOle(gclrbackFarbe)
        txtBriefing.BackColor = ColorTranslator.FromOle(gclrbackFarbe)


        cmdOk.BackColor = ColorTranslator.FromOle(gclrFarbeORTS)


        ' From here on, an error shows a message and Resume Next continues with the following
        ' statement, so one failing step does not stop the form from opening. The color lines
        ' above are outside this handler.
        On Error GoTo err_Routine

        '=========================================================
        'Variablen definieren
        '=========================================================

        Dim fontListenEintraege As Font = New Font("Courier New", 10, FontStyle.Regular)
        lstAufgabenListe.Font = fontListenEintraege

        Dim i As Integer
        Dim strZeileNeu As String = ""
        Dim strAufgabeDateiname As String = ""
        Dim strAufgabeName As String = ""
        Dim strAufgabeBriefing As String = ""
        Dim strAufgabeStartTime As String = ""
        Dim strAufgabeSeason As String = ""


        '=========================================================
        'Aufgabenname der zuvor geöffneten Route löschen
        '=========================================================

        gstrAufgabenDateiNameGewaehlt = ""

        ' Shrinks the table to entry 0 only, so j below can count entries from 1.
        ReDim Preserve mstrArrAufgaben(5, 0)

        If UCase(gstrAddOnSprache) = "DE" Then
            Me.Text = "Wähle eine Aufgabe"
            cmdOk.Text = "Aufgabe mit Open Rails starten"
        Else
            Me.Text = "Select an activity"
            cmdOk.Text = "Start activity with Open Rails"
        End If


        '=========================================================
        'Datenbank ACTIVITIES einlesen
        '=========================================================

        Call subLiesDateiFeld(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\" & "ACTIVITIES\", False, ".act")

        ' File names are read from index 1 on, so an upper bound of 0 means there are no files and
        ' the list stays empty.
        If UBound(gstrArrDateiNamen) > 0 Then
            Dim j As Integer = 0

            For i = 1 To UBound(gstrArrDateiNamen)

                ' For skipped or failed files subDatei_Lesen returns an empty file name, while the
                ' other outputs may still hold the previous file's values. That is why only the
                ' file name decides whether an entry is added.
                Call subDatei_Lesen(gstrArrDateiNamen(i), strAufgabeDateiname, strAufgabeName, strAufgabeBriefing, strAufgabeStartTime, strAufgabeSeason)

                If strAufgabeDateiname > "" Then
                    j = j + 1
                    ' Preserve keeps the earlier entries; only the last dimension grows, one entry
                    ' per kept file.
                    ReDim Preserve mstrArrAufgaben(5, j)
                    mstrArrAufgaben(1, j) = strAufgabeDateiname
                    mstrArrAufgaben(2, j) = strAufgabeName
                    mstrArrAufgaben(3, j) = strAufgabeBriefing
                    mstrArrAufgaben(4, j) = strAufgabeStartTime
                    mstrArrAufgaben(5, j) = strAufgabeSeason
                End If

            Next i

            '=========================================================
            'Aufgabenliste sortieren, Spalte 2, Aufgabennamen
            '=========================================================

            Call subArraySort(mstrArrAufgaben, 2)

            ' The list is filled from the sorted table in order, which keeps list index i aligned
            ' with entry i+1.
            For i = 1 To j
                'Kennung incl. Versionsnummern hinzufügen
                strZeileNeu = ""
                ' The check ignores case, and the suffix is added only to the displayed text, not
                ' to the stored name.
                If InStr(UCase(mstrArrAufgaben(1, i)), "BSTE01") > 0 Then strZeileNeu = " UpDate 01"

                lstAufgabenListe.Items.Add(mstrArrAufgaben(2, i) & strZeileNeu)
            Next

        End If


        '=========================================================
        'Index der zuletzt geöffneten Route merken und in Index schreiben
        '=========================================================
        If CInt(Val(gstrIndexLastORAct)) >= 0 And CInt(Val(gstrIndexLastORAct)) < lstAufgabenListe.Items.Count Then
            ' Val turns an empty or non-numeric saved value into 0. For example, a saved "3" with
            ' only 2 items fails the range test, so the first item is selected instead. Setting
            ' the index raises SelectedIndexChanged, which fills briefing, time and season.
            lstAufgabenListe.SelectedIndex = Val(gstrIndexLastORAct)
        ElseIf lstAufgabenListe.Items.Count > 0 Then
            lstAufgabenListe.SelectedIndex = 0
        End If

Exit Sub

err_Routine:
        gvarMsgBoxAntwort = MsgBox("Fehler in Sub:" & vbCr & """subDatei_Lesen""" & vbCr & vbCr & Err.Description & vbCr & "Fehlernummer: " & Err.Number)
        ' Continues after the failed statement. Errors inside subDatei_Lesen are handled there and
        ' do not reach this handler.
        Resume Next

    End Sub

    ''' <summary>
    ''' Exchange sort: each entry x is compared with every later entry y by field 2, the name, and
    ''' all five fields are swapped together so an entry stays whole. For names B, A, C, the step
    ''' x=1, y=2 swaps B and A, giving A, B, C. Entry 0 is not touched.
    ''' </summary>
    Private Sub subArraySort(ByRef strArray As Array, intDominantDimension As Integer)
        '=========================================================
        'Liste alphabetisch sortieren
        '=========================================================

        Dim x, y, z As Integer
        Dim strZwischenablage As String

        For x = 1 To UBound(strArray, 2)
            'Mit "2"  wird die Spalte mit der dominanten Suche festgelegt
            For y = x + 1 To UBound(strArray, 2)
                If strArray(2, x) > strArray(2, y) Then
                    For z = 1 To 5
                        strZwischenablage = strArray(z, y)
                        strArray(z, y) = strArray(z, x)
                        strArray(z, x) = strZwischenablage
                    Next z
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Reads one .act file whole and fills the ByRef outputs from the first Name, Briefing,
    ''' StartTime and Season markers in the text. Each value is cut with Mid from after its marker
    ''' up to the first " )" following it. The file name output is cleared first and set only for
    ''' kept files, which is how the caller tells them apart.
    ''' </summary>
    Private Sub subDatei_Lesen(strDateiName, ByRef strAufgabeDateiname, ByRef strAufgabeName, ByRef strAufgabeBriefing, ByRef strAufgabeStartTime, ByRef strAufgabeSeason)

        On Error GoTo err_Routine

        '=========================================================
        'Variablen definieren
        '=========================================================

        Dim objFSO, objText
        Dim strInhalt As String

        '=========================================================
        'ACH-Datei öffnen
        '=========================================================
        objFSO = CreateObject("Scripting.FileSystemObject")
        strAufgabeDateiname = ""

        ' Mode 1 reads, 0 does not create a missing file, and -2 opens it in the system default
        ' format.
        objText = objFSO.OpenTextFile(gstrAddOnPath & "ROUTES\" & gstrAddOnNameROUTE & "\ACTIVITIES\" & strDateiName, 1, 0, -2)
        strInhalt = ""
        strInhalt = objText.ReadAll()
        objText.close()

        '=========================================================
        'Haupt- oder Mehrspieler-Aktivität?
        '=========================================================


        If InStr(strInhalt, "Mode ( 0 )") = 0 And InStr(strInhalt, "Mode ( 3 )") = 0 Then


            ' Files containing "Mode ( 0 )" or "Mode ( 3 )" never get here, so their file name
            ' stays empty and the caller skips them.
            strAufgabeDateiname = strDateiName

            '=========================================================
            'Activity Name
            '=========================================================

            strAufgabeName = Mid(strInhalt, InStr(strInhalt, "Name ( ") + 7, InStr(Mid(strInhalt, InStr(strInhalt, "Name ( ")), " )") - 8)
            ' With Name ( "Test" ), the cut starts on the opening quote and " )" sits at position
            ' 14 from the marker, so 14 - 8 = 6 characters are taken, and removing quotes leaves
            ' Test. A missing marker or closing " )" gives Mid a start of 0 or a negative length,
            ' which raises and goes to err_Routine.
            strAufgabeName = Trim(Replace(strAufgabeName, """", ""))

            '=========================================================
            'Aufgaben-oder Mehrspieler-Aktivität Briefing
            '=========================================================

            strAufgabeBriefing = Mid(strInhalt, InStr(strInhalt, "Briefing ( ") + 12, InStr(Mid(strInhalt, InStr(strInhalt, "Briefing ( ")), " )") - 12)

            'Sonderzeichen korrigieren für Veröffentlichung in einem lstBox-Objekt
            ' -> Die Zeilenumbrüche und Tabulatoren werden beseitigt
            ' -> Die Anführungszeichen, welche aus Zeilenumbruchkommandos bestehen, werden beseitigt
            strAufgabeBriefing = Trim(Replace(strAufgabeBriefing, "\" & Chr(34), "'"))
            ' Escaped quotes became apostrophes first, so they survive the removal of all quotes
            ' at the end.
            strAufgabeBriefing = Trim(Replace(strAufgabeBriefing, vbTab, ""))
            strAufgabeBriefing = Trim(Replace(strAufgabeBriefing, Chr(13), ""))
            strAufgabeBriefing = Trim(Replace(strAufgabeBriefing, Chr(10), ""))
            strAufgabeBriefing = Trim(Replace(strAufgabeBriefing, "\n" & Chr(34) & "+", "\n"))
            ' Each literal \n becomes a real CR LF for the text box; the raw line breaks were
            ' removed just before.
            strAufgabeBriefing = Trim(Replace(strAufgabeBriefing, "\n", Chr(13) & Chr(10)))
            strAufgabeBriefing = Trim(Replace(strAufgabeBriefing, Chr(13) & Chr(10) & " ", Chr(13) & Chr(10)))
            ' Also removes the closing quote that the briefing cut includes.
            strAufgabeBriefing = Trim(Replace(strAufgabeBriefing, """", ""))

            '=========================================================
            'Aufgaben-oder Mehrspieler-Aktivität StartTime
            '=========================================================
            strAufgabeStartTime = Mid(strInhalt, InStr(strInhalt, "StartTime ( ") + 12, InStr(Mid(strInhalt, InStr(strInhalt, "StartTime ( ")), " )") - 13)
            ' The cut of length p - 13 stops before " )", leaving only the space-separated
            ' numbers.
            strAufgabeStartTime = Trim(Replace(strAufgabeStartTime, " ", ":"))
            ' Example: "8 5 0" becomes "8:5:0", then "8:5" here, then "8:05" below. "8 0 0" ends
            ' as "8:00". Nonzero seconds are kept: "8 30 5" ends as "8:30:05".
            If Mid(strAufgabeStartTime, Len(strAufgabeStartTime) - 1, 2) = ":0" Then
                strAufgabeStartTime = Mid(strAufgabeStartTime, 1, Len(strAufgabeStartTime) - 2)
            End If
            If Mid(strAufgabeStartTime, Len(strAufgabeStartTime) - 1, 1) = ":" Then
                strAufgabeStartTime = System.Text.RegularExpressions.Regex.Replace(strAufgabeStartTime, ":(\d)(?!\d)", ":0$1")
            End If

            '=========================================================
            'Aufgaben-oder Mehrspieler-Aktivität Season
            '=========================================================

            strAufgabeSeason = Mid(strInhalt, InStr(strInhalt, "Season ( ") + 9, InStr(Mid(strInhalt, InStr(strInhalt, "Season ( ")), " )") - 10)
            ' Only 0 to 3 are translated, and any other value stays as read. Winter has no German
            ' branch because the word is the same.
            Select Case strAufgabeSeason
                Case "0"
                    strAufgabeSeason = "Spring"
                    If UCase(gstrAddOnSprache) = "DE" Then
                        strAufgabeSeason = "Frühling"
                    End If
                Case "1"
                    strAufgabeSeason = "Summer"
                    If UCase(gstrAddOnSprache) = "DE" Then
                        strAufgabeSeason = "Sommer"
                    End If
                Case "2"
                    strAufgabeSeason = "Autumn"
                    If UCase(gstrAddOnSprache) = "DE" Then
                        strAufgabeSeason = "Herbst"
                    End If
                Case "3"
                    strAufgabeSeason = "Winter"
            End Select


        End If

' Keeps the normal path from running into the handler below.
Exit Sub

err_Routine:
        ' The routine ends here. The file is closed, and the cleared file name makes the caller
        ' skip it, so no values from the previous file are listed.
        strAufgabeDateiname = ""
        If objText IsNot Nothing Then objText.close()
        gvarMsgBoxAntwort = MsgBox("Fehler in Sub:" & vbCr & """subDatei_Lesen""" & vbCr & vbCr & Err.Description & vbCr & "Fehlernummer: " & Err.Number)

    End Sub

    ''' <summary>
    ''' Shows the details of entry index+1, with a language-dependent suffix on the time, such as
    ''' "8:05 o'clock" or "8:05 Uhr".
    ''' </summary>
    Private Sub lstAufgabenListe_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAufgabenListe.SelectedIndexChanged
        If lstAufgabenListe.SelectedIndex + 1 <= UBound(mstrArrAufgaben, 2) Then

            txtBriefing.Text = mstrArrAufgaben(3, lstAufgabenListe.SelectedIndex + 1)

            Dim strUhr As String = " o'clock"
            If UCase(gstrAddOnSprache) = "DE" Then strUhr = " Uhr"
            lblStartTime.Text = mstrArrAufgaben(4, lstAufgabenListe.SelectedIndex + 1) & strUhr

            lblSeason.Text = mstrArrAufgaben(5, lstAufgabenListe.SelectedIndex + 1)
        End If
    End Sub
End Class
