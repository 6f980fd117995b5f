''' <summary>
''' Shows installation help for an update in German or English, picked on load from the global
''' language code. The text tells the user that an executable and a folder must be in the same
''' directory, and the OK button closes and disposes the form.
''' </summary>
Public Class frmInstallHelp

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click

        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub frmInstallHelp_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Each strCR pair ends a line and adds a blank line, which spaces the entries in the text
        ' box.
        Dim strCR As String = vbCrLf

        ' UCase makes the check ignore case, so "de" also selects German, and any other value,
        ' including empty, gives English.
        If UCase(gstrAddOnSprache) = "DE" Then

            Me.Text = "Hilfe zur Installation von Usedom in den 1920ern UpDate01"
            txtText.Text = "Für die Installation des UpDate01 ist es notwendig, dass sich" & strCR & strCR & _
            """" & "OBTEDEX-Start-UpDate01.exe" & """" & strCR & strCR & _
            "und der Ordner" & strCR & strCR & _
            """" & "Usedom_in_den_1920ern UpDate01" & """" & strCR & strCR & _
            "im gleichen Unterverzeichnis befinden (siehe rechts im Bild unten)." & strCR & strCR

            ' Appended after the block above, so this instruction follows its two trailing line
            ' breaks.
            txtText.Text = txtText.Text & "Starten Sie die " & """" & "OBTEDEX-Start-UpDate01.exe" & """" & " dann von dort direkt."

        Else

            Me.Text = "Help for installation of " & """" & "Usedom in den 1920ern UpDate01" & """"
            txtText.Text = "To install the UpDate01 it is required that" & strCR & strCR & _
            """" & "OBTEDEX-Start-UpDate01.exe" & """" & strCR & strCR & _
            "and the folder" & strCR & strCR & _
            """" & "Usedom_in_den_1920ern UpDate01" & """" & strCR & strCR & _
            "are in the same subfolder (see picture below right side)." & strCR & strCR
            txtText.Text = txtText.Text & "Start " & """" & "OBTEDEX-Start-UpDate01.exe" & """" & " directly from there."

        End If


    End Sub
End Class
