''' <summary>
''' Checks that Codieren raises each character code by five and takes 255 off codes past 255, so 253
''' becomes 3.
''' </summary>
Public Class CryptTests
    <Fact>
    Public Sub Codieren_hebt_jedes_Zeichen_um_5_und_bricht_ueber_255_um()
        Dim objCrypt As New class_rss_crypt
        Assert.Equal("fgh", objCrypt.Codieren("abc", gcstrKryptKonstante))
        Assert.Equal(Chr(3) & Chr(255), objCrypt.Codieren(Chr(253) & Chr(250), gcstrKryptKonstante))
    End Sub
End Class
