''' <summary>
''' A folder-picker dialog. Choosing a drive moves Dir1 there, Dir1 changes copy its path into
''' Text1, and each Text1 change checks that the folder exists, sets gstrfrmFolder and reports in
''' lblWarnung whether the file named by gstrfrmFolderTag is there. OK stores the typed path with a
''' trailing backslash and sets gblnfrmFolderOK True, while Load and Cancel leave it False, so
''' callers read both globals after the form closes.
''' </summary>
Public Class frmFolder
    Private Sub frmFolder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = gfrmFolderText
        Text1.Text = Dir1.Path
        gblnfrmFolderOK = False
    End Sub
    Private Sub subCaptions()
        ' Any casing of "de" selects German, and every other value gives English.
        If UCase$(gstrAddOnSprache) = "DE" Then
            Me.Text = "Wähle ein Verzeichnis"

        Else
            Me.Text = "Choose a directory"
        End If

    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        gblnfrmFolderOK = False
        Me.Close()
        ' The results live in the globals, so the form can be disposed right after closing.
        Me.Dispose()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' This takes Text1 as typed, not the checked gstrfrmFolder, so OK does not depend on the
        ' folder test. For example, "C:\Data" becomes "C:\Data\", while "C:\" stays as it is.
        gstrfrmFolder = Text1.Text
        If Microsoft.VisualBasic.Right(gstrfrmFolder, 1) <> "\" Then
            gstrfrmFolder = gstrfrmFolder & "\"
        End If
        gblnfrmFolderOK = True
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Dir1_Change(ByVal sender As Object, ByVal e As System.EventArgs) Handles Dir1.Change
        Text1.Text = Dir1.Path
    End Sub
    Private Sub Dir1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Dir1.Click
        ' All three Dir1 handlers write Text1, and each write fires Text1_TextChanged, which
        ' checks the folder again.
        Text1.Text = Dir1.Path
    End Sub
    Private Sub Dir1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Dir1.SelectedIndexChanged
        Text1.Text = Dir1.Path
    End Sub
    Private Sub drvLaufwerkListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drvLaufwerkListBox.SelectedIndexChanged
        On Error GoTo drvLaufwerkListBox_Error

        lblWarnung.Text = ""
        ' An unready drive makes this assignment raise; drvLaufwerkListBox_Error then shows the
        ' warning and Dir1 keeps its previous path.
        Dir1.Path = drvLaufwerkListBox.Drive
        Exit Sub
drvLaufwerkListBox_Error:
        If UCase$(gstrAddOnSprache) = "DE" Then
            lblWarnung.Text = "Laufwerk nicht verfügbar!"
        Else
            lblWarnung.Text = "Drive is not available!"
        End If
    End Sub
    Public Sub Text1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.TextChanged

        Dim blnPrüfe As Boolean
        Dim objFSO

        ' A late-bound COM FileSystemObject is created on every text change.
        objFSO = CreateObject("Scripting.FileSystemObject")

        lblWarnung.Text = ""

        ' It is cleared first, so a path that does not exist leaves gstrfrmFolder empty.
        gstrfrmFolder = ""
        If objFSO.FolderExists(Text1.Text) = True Then
            gstrfrmFolder = Text1.Text

            subLiesDateiFeld(Text1.Text, True, "")

            ' en Wert in gstrfrmFolderTag NACH subLiesDateiFeld aufrufen!!
            If gintArrDateiAnzahl > 0 And gstrfrmFolderTag > "" Then
                blnPrüfe = False
                If objFSO.FileExists(Text1.Text & "\" & gstrfrmFolderTag) = True Then
                    blnPrüfe = True
                End If
            End If

            ' If the file count is zero or the tag test fails, blnPrüfe keeps its default False
            ' and the red "not found" message is shown.
            If blnPrüfe = True Then
                ' FromOle reads BGR order, so &H9900 is green here and &HFF below is red.
                lblWarnung.ForeColor = System.Drawing.ColorTranslator.FromOle(&H9900)
                If UCase$(gstrAddOnSprache) = "DE" Then
                    lblWarnung.Text = """" & gstrfrmFolderTag & """ gefunden. Das Verzeichnis scheint ok."
                Else
                    lblWarnung.Text = """" & gstrfrmFolderTag & """ found. The folder seems to be correct."
                End If

            Else
                lblWarnung.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
                If UCase$(gstrAddOnSprache) = "DE" Then
                    lblWarnung.Text = """" & gstrfrmFolderTag & """ im gewählten Verzeichnis NICHT gefunden!"
                Else
                    lblWarnung.Text = """" & gstrfrmFolderTag & """ NOT found in the choosed folder!"
                End If
            End If

        End If


    End Sub

End Class
