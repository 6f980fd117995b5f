''' <summary>
''' Lets the user choose German or English at startup: load colours the form from a global OLE
''' colour and clears the chosen flag, and OK stores "DE" or "EN" and sets the flag before closing.
''' </summary>
Public Class frmSprache

    Private Sub Form_Load() Handles Me.Load

        Dim objControl As Object

        'Formularfarbe setzen
        Me.BackColor = ColorTranslator.FromOle(CInt(gclrbackFarbe))

        'Farbe der Formularinhalte setzen 
        For Each objControl In Me.Controls

            ' Only direct children of the form are recoloured here.
            objControl.BackColor = ColorTranslator.FromOle(CInt(gclrbackFarbe))

        Next

        'Text in Form einsetzen
        Me.Text = """" & gstrAddOnName & """" & "  Start"

        ' Reset so closing without OK leaves the flag False.
        gblnSpracheGewaehlt = False

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click

        If optDeutsch.Checked = True Then
            gstrAddOnSprache = "DE"
        Else
            gstrAddOnSprache = "EN"
        End If

        gblnSpracheGewaehlt = True

        Me.Close()
        Me.Dispose()


    End Sub
End Class
