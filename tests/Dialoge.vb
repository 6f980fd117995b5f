''' <summary>
''' MsgBox and ShowDialog wait for a click: a timer on the test's thread finds the open dialog and
''' answers it with the next answer in turn (the text of a button, or an action on the form). A
''' dialog that the next answer doesn't fit is closed and fails the test, so no test hangs.
''' </summary>
Friend Module basDialoge
    Private mobjAntworten As New Queue(Of Func(Of Form, Boolean))
    Private WithEvents mobjUhr As Timer
    Friend gstrGesehen As New List(Of String)    'Titel der beantworteten Dialoge
    Friend gstrUnerwartet As New List(Of String)

    Friend Sub Antworte(strKnopf As String)
        Antworte(Function(f) Klicke(f, strKnopf))
    End Sub

    Friend Sub Antworte(objAntwort As Func(Of Form, Boolean))
        mobjAntworten.Enqueue(objAntwort)
    End Sub

    Friend Sub Antworte(Of T As Form)(objAktion As Action(Of T))
        Antworte(Function(f)
                     If TypeOf f IsNot T Then Return False
                     objAktion(CType(f, T))
                     Return True
                 End Function)
    End Sub

    ''' <summary>Starts the answering timer on the calling (the test's UI) thread.</summary>
    Friend Sub Beantworten()
        mobjAntworten.Clear() : gstrGesehen.Clear() : gstrUnerwartet.Clear()
        mobjUhr = New Timer With {.Interval = 100}
        mobjUhr.Start()
    End Sub

    Friend Sub Beenden()
        mobjUhr.Stop()
        Assert.Empty(gstrUnerwartet)
        Assert.Equal(0, mobjAntworten.Count)
    End Sub

    Friend Function Klicke(objForm As Control, strKnopf As String) As Boolean
        For Each objKnopf In Knoepfe(objForm)
            If objKnopf.Text.Replace("&", "") = strKnopf Then
                objKnopf.PerformClick()
                Return True
            End If
        Next
        Return False
    End Function

    Private Iterator Function Knoepfe(objControl As Control) As IEnumerable(Of Button)
        For Each objKind As Control In objControl.Controls
            If TypeOf objKind Is Button Then Yield CType(objKind, Button)
            For Each objKnopf In Knoepfe(objKind)
                Yield objKnopf
            Next
        Next
    End Function

    Private Sub mobjUhr_Tick(sender As Object, e As EventArgs) Handles mobjUhr.Tick
        For Each objForm In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            If objForm.Visible AndAlso objForm.Modal Then
                Dim strTitel = objForm.Text
                If mobjAntworten.Count > 0 AndAlso mobjAntworten.Peek()(objForm) Then
                    mobjAntworten.Dequeue()
                    gstrGesehen.Add(strTitel)
                    Console.WriteLine("Dialog: " & strTitel)
                Else
                    gstrUnerwartet.Add(strTitel)
                    Console.WriteLine("Unerwartet: " & strTitel)
                    objForm.Close()
                End If
                Return
            End If
        Next
    End Sub
End Module
