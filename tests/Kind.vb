''' <summary>
''' Jobs that reach End, which ends the whole process, run in a child process: this program started
''' as "mono EvroTo.Tests.exe Name" runs the Sub of that name from basKindAblaeufe.
''' </summary>
Public Module basKind
    Public Sub Main(strArgumente As String())
        Dim objAblauf = GetType(basKindAblaeufe).GetMethod(strArgumente(0))
        objAblauf.Invoke(Nothing, Nothing)
    End Sub

    ''' <summary>Runs one Sub of basKindAblaeufe in a child process; returns what it printed and its exit code.</summary>
    Friend Function ImKind(strAblauf As String, Optional intSekunden As Integer = 60) As (Ausgabe As String, Code As Integer)
        Dim objStart As New ProcessStartInfo("mono", """" & GetType(basKind).Assembly.Location & """ " & strAblauf) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = gstrBasis}
        objStart.EnvironmentVariables("MONO_IOMAP") = "all"
        Using objKind = Process.Start(objStart)
            Dim strAusgabe = objKind.StandardOutput.ReadToEndAsync()
            If Not objKind.WaitForExit(intSekunden * 1000) Then objKind.Kill()
            Return (strAusgabe.Result, objKind.ExitCode)
        End Using
    End Function
End Module
