' Codieren shifts each character code up by 5 and DeCodieren shifts each code down by 5, both
' wrapping around at 255.
Option Explicit On
Public Class class_rss_crypt
Public Function Codieren(txtString As String, txtKey As String) As String
Dim S%, L%, KPos%, KAsc%
Codieren = ""
KPos = 1: L = Len(txtKey)
For S = 1 To Len(txtString)
    KAsc = Asc(Mid(txtString, S, 1)) + 5
    ' Wraps by subtracting 255: code 252 gives 257, then 2, which DeCodieren turns back into 252.
    If KAsc > 255 Then KAsc = KAsc - 255
    Codieren = Codieren & Chr(KAsc)
    KPos = KPos + 1
    If KPos > L Then KPos = 1
Next S
End Function

Public Function DeCodieren(txtString As String, txtKey As String) As String
Dim S%, L%, KPos%, KAsc%
DeCodieren = ""
KPos = 1: L = Len(txtKey)
For S = 1 To Len(txtString)
    KAsc = Asc(Mid(txtString, S, 1)) - 5
    If KAsc < 0 Then KAsc = 255 + KAsc
    DeCodieren = DeCodieren & Chr(KAsc)
    KPos = KPos + 1
    If KPos > L Then KPos = 1
Next S
End Function
End Class
