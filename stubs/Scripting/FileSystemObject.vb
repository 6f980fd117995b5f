' Stand-in for the COM object Scripting.FileSystemObject: the members the program calls, working on
' this machine's file system with Windows rules ("\" and "/" both separate, names match without
' regard to case). Failures raise the scripting runtime's error numbers (53 file not found, 58 file
' already exists, 70 permission denied, 76 path not found).
<ProgId("Scripting.FileSystemObject"), ComVisible(True)>
Public Class FileSystemObject

    ''' <summary>Turns a Windows path into this machine's path, matching each name without case.</summary>
    Friend Shared Function Pfad(strPfad As String) As String
        Dim strTeile = strPfad.Replace("\"c, "/"c).Split("/"c)
        Dim strErgebnis = If(strPfad.StartsWith("\") OrElse strPfad.StartsWith("/"), "/", "")
        For Each strTeil In strTeile
            If strTeil = "" OrElse strTeil = "." Then Continue For
            Dim strOrt = If(strErgebnis = "", ".", strErgebnis)
            Dim strName = strTeil
            If Directory.Exists(strOrt) AndAlso Not (File.Exists(Path.Combine(strOrt, strTeil)) OrElse Directory.Exists(Path.Combine(strOrt, strTeil))) Then
                For Each strEintrag In Directory.GetFileSystemEntries(strOrt)
                    If String.Equals(Path.GetFileName(strEintrag), strTeil, StringComparison.OrdinalIgnoreCase) Then
                        strName = Path.GetFileName(strEintrag)
                        Exit For
                    End If
                Next
            End If
            strErgebnis = If(strErgebnis = "", strName, If(strErgebnis.EndsWith("/"), strErgebnis & strName, strErgebnis & "/" & strName))
        Next
        Return If(strErgebnis = "", ".", strErgebnis)
    End Function

    Public Function FileExists(strPfad As String) As Boolean
        Return File.Exists(Pfad(strPfad))
    End Function

    Public Function FolderExists(strPfad As String) As Boolean
        Return Directory.Exists(Pfad(strPfad))
    End Function

    Public Function GetFile(strPfad As String) As FsoFile
        If Not FileExists(strPfad) Then Err.Raise(53, "Scripting.FileSystemObject", "File not found: " & strPfad)
        Return New FsoFile(Pfad(strPfad))
    End Function

    Public Function GetFolder(strPfad As String) As FsoFolder
        If Not FolderExists(strPfad) Then Err.Raise(76, "Scripting.FileSystemObject", "Path not found: " & strPfad)
        Return New FsoFolder(Pfad(strPfad))
    End Function

    Public Function CreateFolder(strPfad As String) As FsoFolder
        Dim strZiel = Pfad(strPfad).TrimEnd("/"c)
        If File.Exists(strZiel) OrElse Directory.Exists(strZiel) Then Err.Raise(58, "Scripting.FileSystemObject", "File already exists: " & strPfad)
        If Not Directory.Exists(Path.GetDirectoryName(Path.GetFullPath(strZiel))) Then Err.Raise(76, "Scripting.FileSystemObject", "Path not found: " & strPfad)
        Directory.CreateDirectory(strZiel)
        Return New FsoFolder(strZiel)
    End Function

    ''' <summary>The source may end in a wildcard; the destination is a folder when it ends in "\" or the source has one.</summary>
    Public Sub CopyFile(strQuelle As String, strZiel As String, Optional blnUeberschreiben As Boolean = True)
        For Each strDatei In Quellen(strQuelle)
            Dim strZielDatei = ZielDatei(strDatei, strZiel, strQuelle)
            If File.Exists(strZielDatei) Then
                If Not blnUeberschreiben Then Err.Raise(58, "Scripting.FileSystemObject", "File already exists: " & strZielDatei)
                If (File.GetAttributes(strZielDatei) And FileAttributes.ReadOnly) <> 0 Then Err.Raise(70, "Scripting.FileSystemObject", "Permission denied: " & strZielDatei)
            End If
            File.Copy(strDatei, strZielDatei, True)
        Next
    End Sub

    Public Sub MoveFile(strQuelle As String, strZiel As String)
        For Each strDatei In Quellen(strQuelle)
            Dim strZielDatei = ZielDatei(strDatei, strZiel, strQuelle)
            If File.Exists(strZielDatei) Then Err.Raise(58, "Scripting.FileSystemObject", "File already exists: " & strZielDatei)
            File.Move(strDatei, strZielDatei)
        Next
    End Sub

    Public Sub DeleteFile(strPfad As String, Optional blnErzwingen As Boolean = False)
        For Each strDatei In Quellen(strPfad)
            If Not blnErzwingen AndAlso (File.GetAttributes(strDatei) And FileAttributes.ReadOnly) <> 0 Then Err.Raise(70, "Scripting.FileSystemObject", "Permission denied: " & strDatei)
            File.SetAttributes(strDatei, FileAttributes.Normal)
            File.Delete(strDatei)
        Next
    End Sub

    Public Sub DeleteFolder(strPfad As String, Optional blnErzwingen As Boolean = False)
        ' A wildcard in the last name, which the scripting runtime's DeleteFolder expands, is not
        ' expanded in this stub: the name is looked up as it stands, so such a call raises 76
        ' unless a folder has that literal name.
        Dim strOrdner = Pfad(strPfad)
        If Not Directory.Exists(strOrdner) Then Err.Raise(76, "Scripting.FileSystemObject", "Path not found: " & strPfad)
        For Each strDatei In Directory.GetFiles(strOrdner, "*", SearchOption.AllDirectories)
            If (File.GetAttributes(strDatei) And FileAttributes.ReadOnly) <> 0 Then
                If Not blnErzwingen Then Err.Raise(70, "Scripting.FileSystemObject", "Permission denied: " & strDatei)
                File.SetAttributes(strDatei, FileAttributes.Normal)
            End If
        Next
        Directory.Delete(strOrdner, True)
    End Sub

    ''' <summary>The drive of a path is the mount point that holds it.</summary>
    Public Function GetDriveName(strPfad As String) As String
        ' The scripting runtime takes the drive from the text of the path alone, "C:" for "C:\x"
        ' and an empty string for a relative path, without looking at the disk; this stub instead
        ' resolves the path against the current folder and returns the longest mount point that
        ' holds it, "/" when no other does.
        Dim strVoll = Path.GetFullPath(Pfad(strPfad))
        Dim strBester = "/"
        For Each objLaufwerk In DriveInfo.GetDrives()
            Dim strName = objLaufwerk.Name.TrimEnd("/"c) & "/"
            If (strVoll & "/").StartsWith(strName) AndAlso strName.Length > strBester.Length Then strBester = objLaufwerk.Name
        Next
        Return strBester
    End Function

    Public Function GetDrive(strLaufwerk As String) As FsoDrive
        ' Any argument yields a drive in this stub, at worst "/", so the error 68 that the
        ' scripting runtime raises for a drive that doesn't exist never occurs here.
        Return New FsoDrive(New DriveInfo(GetDriveName(strLaufwerk)))
    End Function

    ''' <summary>Only reading (1) is called; format -2 reads the system default, Unicode when the file starts with its byte-order mark.</summary>
    Public Function OpenTextFile(strPfad As String, Optional intModus As Integer = 1, Optional blnAnlegen As Boolean = False, Optional intFormat As Integer = 0) As FsoTextStream
        ' The mode and create arguments are ignored in this stub: a missing file always raises 53
        ' and the stream only reads, whereas the scripting runtime can open for writing or
        ' appending and create the file; format 0 uses a fixed code page here rather than the
        ' system's ANSI one.
        If Not FileExists(strPfad) Then Err.Raise(53, "Scripting.FileSystemObject", "File not found: " & strPfad)
        Dim objKodierung = If(intFormat = -1, Text.Encoding.Unicode, Text.Encoding.GetEncoding(28591))
        Return New FsoTextStream(New StreamReader(Pfad(strPfad), objKodierung, intFormat = -2))
    End Function

    Private Function Quellen(strQuelle As String) As String()
        Dim strName = strQuelle.Replace("/"c, "\"c)
        Dim intTrenner = strName.LastIndexOf("\"c)
        If strName.IndexOfAny({"*"c, "?"c}) < 0 Then
            If Not FileExists(strQuelle) Then Err.Raise(53, "Scripting.FileSystemObject", "File not found: " & strQuelle)
            Return {Pfad(strQuelle)}
        End If
        Dim strOrdner = If(intTrenner < 0, ".", Pfad(strName.Substring(0, intTrenner + 1)))
        If Not Directory.Exists(strOrdner) Then Err.Raise(76, "Scripting.FileSystemObject", "Path not found: " & strQuelle)
        Dim strDateien = Directory.GetFiles(strOrdner, strName.Substring(intTrenner + 1))
        If strDateien.Length = 0 Then Err.Raise(53, "Scripting.FileSystemObject", "File not found: " & strQuelle)
        Return strDateien
    End Function

    Private Function ZielDatei(strDatei As String, strZiel As String, strQuelle As String) As String
        Dim strZielPfad = Pfad(strZiel)
        Dim blnOrdner = strZiel.EndsWith("\") OrElse strZiel.EndsWith("/") OrElse strQuelle.IndexOfAny({"*"c, "?"c}) >= 0 OrElse Directory.Exists(strZielPfad)
        If blnOrdner Then
            If Not Directory.Exists(strZielPfad) Then Err.Raise(76, "Scripting.FileSystemObject", "Path not found: " & strZiel)
            Return Path.Combine(strZielPfad, Path.GetFileName(strDatei))
        End If
        If Not Directory.Exists(Path.GetDirectoryName(Path.GetFullPath(strZielPfad))) Then Err.Raise(76, "Scripting.FileSystemObject", "Path not found: " & strZiel)
        Return strZielPfad
    End Function
End Class

Public Class FsoFile
    Private ReadOnly mstrPfad As String

    Friend Sub New(strPfad As String)
        mstrPfad = strPfad
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Path.GetFileName(mstrPfad)
        End Get
    End Property

    Public ReadOnly Property Size As Long
        Get
            Return New FileInfo(mstrPfad).Length
        End Get
    End Property

    ''' <summary>The bits are those of the scripting runtime (1 read-only), which FileAttributes shares.</summary>
    Public Property Attributes As Integer
        Get
            Return File.GetAttributes(mstrPfad)
        End Get
        Set(value As Integer)
            File.SetAttributes(mstrPfad, If(value = 0, FileAttributes.Normal, CType(value, FileAttributes)))
        End Set
    End Property
End Class

Public Class FsoFolder
    Private ReadOnly mstrPfad As String

    Friend Sub New(strPfad As String)
        mstrPfad = strPfad
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Path.GetFileName(mstrPfad.TrimEnd("/"c))
        End Get
    End Property

    Public ReadOnly Property Files As List(Of FsoFile)
        Get
            Dim objListe As New List(Of FsoFile)
            For Each strDatei In Sortiert(Directory.GetFiles(mstrPfad))
                objListe.Add(New FsoFile(strDatei))
            Next
            Return objListe
        End Get
    End Property

    Public ReadOnly Property SubFolders As List(Of FsoFolder)
        Get
            Dim objListe As New List(Of FsoFolder)
            For Each strOrdner In Sortiert(Directory.GetDirectories(mstrPfad))
                objListe.Add(New FsoFolder(strOrdner))
            Next
            Return objListe
        End Get
    End Property

    ''' <summary>In name order, without regard to case, as Windows lists a folder.</summary>
    Private Shared Function Sortiert(strNamen As String()) As String()
        Array.Sort(strNamen, StringComparer.OrdinalIgnoreCase)
        Return strNamen
    End Function
End Class

Public Class FsoDrive
    Private ReadOnly mobjLaufwerk As DriveInfo

    Private Declare Function statvfs Lib "libc" (strPfad As String, bytPuffer As Byte()) As Integer

    Friend Sub New(objLaufwerk As DriveInfo)
        mobjLaufwerk = objLaufwerk
    End Sub

    Public ReadOnly Property IsReady As Boolean
        Get
            Return mobjLaufwerk.IsReady
        End Get
    End Property

    ''' <summary>The file system id of the mount point (statvfs f_fsid, at byte 64 on 64-bit Linux), as a 32-bit number.</summary>
    Public ReadOnly Property SerialNumber As Integer
        Get
            Dim bytPuffer(127) As Byte
            If statvfs(mobjLaufwerk.Name, bytPuffer) <> 0 Then Err.Raise(71, "Scripting.FileSystemObject", "Disk not ready")
            Return BitConverter.ToInt32(bytPuffer, 64)
        End Get
    End Property
End Class

Public Class FsoTextStream
    Private ReadOnly mobjLeser As StreamReader

    Friend Sub New(objLeser As StreamReader)
        mobjLeser = objLeser
    End Sub

    Public Function ReadAll() As String
        ' An empty file gives an empty string in this stub, where the scripting runtime's ReadAll
        ' raises error 62, input past end of file.
        Return mobjLeser.ReadToEnd()
    End Function

    Public Sub Close()
        mobjLeser.Close()
    End Sub
End Class
