' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.DirListBox and DriveListBox: only the members
' the program calls (Path, Drive, Change); the rest comes from ListBox and ComboBox.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>Lists the sub-folders of Path (and ".." for its parent); a double-click on one makes it the new Path.</summary>
    Public Class DirListBox
        Inherits ListBox

        Private mstrPath As String

        Public Event Change As EventHandler

        ''' <summary>Starts on the current folder, as VB6's DirListBox does.</summary>
        Public Sub New()
            Path = Directory.GetCurrentDirectory()
        End Sub

        Public Property Path As String
            Get
                Return mstrPath
            End Get
            Set(value As String)
                Dim strOrt = value.Replace("\"c, IO.Path.DirectorySeparatorChar)
                If Not Directory.Exists(strOrt) Then Throw New DirectoryNotFoundException(value)
                mstrPath = value
                Items.Clear()
                If Directory.GetParent(IO.Path.GetFullPath(strOrt)) IsNot Nothing Then Items.Add("..")
                Dim strOrdnerListe = Directory.GetDirectories(strOrt)
                Array.Sort(strOrdnerListe, StringComparer.OrdinalIgnoreCase)
                For Each strOrdner In strOrdnerListe
                    Items.Add(IO.Path.GetFileName(strOrdner))
                Next
                RaiseEvent Change(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            If SelectedItem IsNot Nothing AndAlso SelectedItem.ToString() = ".." Then
                Path = Directory.GetParent(IO.Path.GetFullPath(mstrPath.Replace("\"c, IO.Path.DirectorySeparatorChar).TrimEnd(IO.Path.DirectorySeparatorChar))).FullName
            ElseIf SelectedItem IsNot Nothing Then
                Path = IO.Path.Combine(mstrPath, SelectedItem.ToString())
            End If
        End Sub
    End Class

    ''' <summary>Lists the drives (mount points); Drive selects the one that holds a path.</summary>
    Public Class DriveListBox
        Inherits ComboBox

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            For Each objDrive In DriveInfo.GetDrives()
                Items.Add(objDrive.Name)
            Next
            Drive = Directory.GetCurrentDirectory()   'starts on the current drive, as VB6's DriveListBox does
        End Sub

        Public Property Drive As String
            Get
                Return CStr(SelectedItem)
            End Get
            Set(value As String)
                Dim strVoll = IO.Path.GetFullPath(value.Replace("\"c, IO.Path.DirectorySeparatorChar))
                Dim strBester As String = Nothing
                For Each strLaufwerk As String In Items
                    If (strVoll & "/").StartsWith(strLaufwerk.TrimEnd("/"c) & "/") AndAlso (strBester Is Nothing OrElse strLaufwerk.Length > strBester.Length) Then
                        strBester = strLaufwerk
                    End If
                Next
                SelectedItem = strBester
            End Set
        End Property
    End Class

End Namespace
