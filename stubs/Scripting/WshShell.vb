' Stand-in for the COM object WScript.Shell: SpecialFolders and CreateShortcut. This machine has no
' .lnk format, so a shortcut is saved as a small executable shell script that changes to its
' working folder and runs its target with its arguments and its own.
<ProgId("WScript.Shell"), ComVisible(True)>
Public Class WshShell

    Public ReadOnly Property SpecialFolders(strName As String) As String
        Get
            If String.Equals(strName, "Programs", StringComparison.OrdinalIgnoreCase) Then Return FileIO.SpecialDirectories.Programs
            Return ""
        End Get
    End Property

    Public Function CreateShortcut(strPfad As String) As WshShortcut
        Return New WshShortcut(strPfad)
    End Function
End Class

Public Class WshShortcut
    Private ReadOnly mstrPfad As String

    Public Property TargetPath As String = ""
    Public Property WorkingDirectory As String = ""
    Public Property Arguments As String = ""
    Public Property Description As String = ""
    Public Property HotKey As String = ""
    Public Property WindowStyle As Integer = 1

    Friend Sub New(strPfad As String)
        mstrPfad = strPfad
    End Sub

    Public Sub Save()
        Dim strDatei = Path.GetFullPath(FileSystemObject.Pfad(mstrPfad))
        If Not Directory.Exists(Path.GetDirectoryName(strDatei)) Then Err.Raise(76, "WScript.Shell", "Path not found: " & mstrPfad)
        Dim strZiel = Path.GetFullPath(FileSystemObject.Pfad(TargetPath))
        Dim strOrdner = If(WorkingDirectory = "", Path.GetDirectoryName(strZiel), Path.GetFullPath(FileSystemObject.Pfad(WorkingDirectory)))
        File.WriteAllText(strDatei, "#!/bin/sh" & vbLf &
            "# " & Description & vbLf &
            "cd " & Wort(strOrdner) & " 2>/dev/null" & vbLf &
            "t=" & Wort(strZiel) & vbLf &
            "if [ -x ""$t"" ]; then exec ""$t"" " & Arguments & " ""$@""; fi" & vbLf &
            "case ""$t"" in *.exe|*.EXE) exec mono ""$t"" " & Arguments & " ""$@"";; esac" & vbLf &
            "exec xdg-open ""$t""" & vbLf)
        chmod(strDatei, &O755)
    End Sub

    Private Declare Function chmod Lib "libc" (strPfad As String, intModus As Integer) As Integer

    Private Shared Function Wort(strText As String) As String
        Return "'" & strText.Replace("'", "'\''") & "'"
    End Function
End Class
