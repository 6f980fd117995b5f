' Stand-in for Microsoft.VisualBasic's ChDrive, which refuses every drive on this machine: compiled
' into the program, so its name is found first. The drive of a path is the mount point that holds it;
' the current folder stays where it is when it already lies on that drive.
Module basChDrive
    Public Sub ChDrive(ByVal Drive As String)
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        Dim strLaufwerk As String = objFSO.GetDriveName(Drive)
        If Not objFSO.FolderExists(strLaufwerk) Then Err.Raise(68, "ChDrive", "Device unavailable")
        If objFSO.GetDriveName(CurDir()) <> strLaufwerk Then ChDir(strLaufwerk)
    End Sub
End Module
