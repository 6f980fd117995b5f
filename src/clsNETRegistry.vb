' Wraps registry access in two classes: clsGSRegSetting holds one named value and works out which
' registry data type it would be stored as, while clsNETRegistry offers shared helpers that read,
' write and delete under HKEY_LOCAL_MACHINE or HKEY_CURRENT_USER. The hive is picked from a short
' or full name, compared case-insensitively, and paths are joined with backslashes. The two
' classes share no state.
Imports Microsoft.Win32

Public Class clsGSRegSetting
    ' Datatypes used in the registry (the ones I use here at least...)
    Private Const REG_NONE                              As Long = 0&
    Private Const REG_SZ                                As Long = 1&
    Private Const REG_EXPAND_SZ                         As Long = 2&
    Private Const REG_BINARY                            As Long = 3&
    Private Const REG_DWORD                             As Long = 4&
    Private Const REG_DWORD_LITTLE_ENDIAN               As Long = 4&
    Private Const REG_DWORD_BIG_ENDIAN                  As Long = 5&
    Private Const REG_LINK                              As Long = 6&
    Private Const REG_MULTI_SZ                          As Long = 7&
    Private Const REG_RESOURCE_LIST                     As Long = 8&
    Private Const REG_FULL_RESOURCE_DESCRIPTOR          As Long = 9&
    Private Const REG_RESOURCE_REQUIREMENTS_LIST        As Long = 10&
    
    Private mstrSettingName As String
    Private mvntSetting As Object
    Private mlngRegDataType As Long
    Private mvarVarTypeVB As VariantType
    Private mstrTypeNameVB As String

    Private Declare Function ExpandEnvironmentStrings Lib "kernel32" Alias "ExpandEnvironmentStringsA" (ByVal lpSrc As String, ByVal lpDst As String, ByVal nSize As Integer) As Integer
    
    ''' <summary>
    ''' Expands the string with the Windows API and returns True when the result differs, e.g.
    ''' "%TEMP%\log" changes so it is True, while "plain" comes back unchanged and is False; if
    ''' either API call returns zero it stays False.
    ''' </summary>
    Private Function IsUnexpEnviron(ByVal StringToCheck As String) As Boolean

        Dim lngReturn As Long
        Dim lngSize As Integer
        Dim tTmp As String
        
        ' lngSize is still zero and no buffer is given, so this call only returns the needed
        ' buffer length, counting the terminating null.
        lngReturn = ExpandEnvironmentStrings(StringToCheck, vbNullString, lngSize)
        
        If lngReturn Then
        
            lngSize = CInt(lngReturn)
            ' Pre-fill a buffer of exactly that length for the second call to write into.
            tTmp = StrDup(lngSize, CChar(vbNullChar))
                    
            lngReturn = ExpandEnvironmentStrings(StringToCheck, tTmp, lngSize)
            
            If lngReturn Then
                ' Remove the NULL terminator
                lngSize = InStr(tTmp, vbNullChar)
                If lngSize Then tTmp = Left(tTmp, lngSize - 1)
                
                ' Is it different? Then it was an manexpanded string
                IsUnexpEnviron = (tTmp <> StringToCheck)
            End If
        
        End If
        
    End Function
    
    
    Public Property Setting() As Object
        Get
            Setting = mvntSetting
        End Get
        Set(ByVal vData As Object)
            mvntSetting = vData
        End Set
    End Property

    ''' <summary>
    ''' Worked out from the current value on each read, so assigning a new Setting changes the
    ''' result.
    ''' </summary>
    Public ReadOnly Property RegDataType() As Long
        Get
            Dim lngReturn As Long
            
            ' VarType sets the vbArray bit for arrays, so this And test separates arrays from
            ' scalars; a Byte array gives vbArray Or vbByte and maps to REG_BINARY, a String array
            ' to REG_MULTI_SZ, any other array to REG_NONE.
            If VarType(mvntSetting) And vbArray Then
                ' Maybe it's binary or multi_sz arrays...
                Select Case True
                    Case VarType(mvntSetting) = (vbArray Or vbByte)
                        lngReturn = REG_BINARY
                    Case VarType(mvntSetting) = (vbArray Or vbString)
                        lngReturn = REG_MULTI_SZ
                    Case Else
                        lngReturn = REG_NONE
                End Select
            Else
                ' Or a more simple datatype...
                Select Case VarType(mvntSetting)
                    ' Other numeric types, such as Double or Short, fall through to REG_NONE.
                    Case vbLong, vbInteger, vbByte
                        ' DWORD if it's a long, an integer or a byte
                        ' Regedit just treats all ints as dwords
                        lngReturn = REG_DWORD
                    Case vbString
                        ' A string holding an expandable reference such as %PATH% is reported as
                        ' REG_EXPAND_SZ.
                        If IsUnexpEnviron(mvntSetting) Then
                            lngReturn = REG_EXPAND_SZ
                        Else
                            lngReturn = REG_SZ
                        End If
                    Case Else
                        lngReturn = REG_NONE
                End Select
            End If
            
            RegDataType = lngReturn
        End Get
    End Property

    Public ReadOnly Property VarTypeVB() As VariantType
        Get
            VarTypeVB = VarType(mvntSetting)
        End Get
    End Property

    Public ReadOnly Property TypeNameVB() As String
        Get
            TypeNameVB = TypeName(mvntSetting)
        End Get
    End Property

    Public Property SettingName() As String
        Get
            SettingName = mstrSettingName
        End Get
        Set(ByVal vData As String)
            mstrSettingName = vData
        End Set
    End Property
    
    
End Class

Public Class clsNETRegistry
#Region "Read Registry"
    
    ''' <summary>
    ''' Registry.GetValue returns the "" default when the key exists but the value does not, and
    ''' Nothing when the key itself is missing; an unrecognised location skips the lookup and
    ''' returns the initial empty string.
    ''' </summary>
    Public Shared Function ReadRegKey(ByVal strRegLocation As String, ByVal strRegPath As String, ByVal strRegKey As String) As Object
        Dim obValue As Object = ""

        Select Case UCase(strRegLocation)
            Case "LOCAL", "HKEY_LOCAL_MACHINE"
                obValue = Registry.GetValue("HKEY_LOCAL_MACHINE\" & strRegPath, strRegKey, "")

            Case "USER", "HKEY_CURRENT_USER"
                obValue = Registry.GetValue("HKEY_CURRENT_USER\" & strRegPath, strRegKey, "")

            Case Else

        End Select

        Return obValue
    End Function
#End Region

#Region "Écrire dans le registre"
    ''' <summary>
    ''' Registry.SetValue creates the key path if needed and picks the registry kind from the .NET
    ''' type of value; the returned object is always the empty string, and an unrecognised location
    ''' writes nothing.
    ''' </summary>
    Public Shared Function WriteRegKey(ByVal strRegLocation As String, ByVal strRegPath As String, ByVal strRegKey As String, ByVal value As Object) As Object
        Dim obValue As Object = ""

        Select Case UCase(strRegLocation)
            Case "LOCAL", "HKEY_LOCAL_MACHINE"
                Registry.SetValue("HKEY_LOCAL_MACHINE\" & strRegPath, strRegKey, value)

            Case "USER", "HKEY_CURRENT_USER"
                Registry.SetValue("HKEY_CURRENT_USER\" & strRegPath, strRegKey, value)

            Case Else

        End Select

        Return obValue
    End Function

#End Region

#Region "Supprimer une clé"
    ''' <summary>
    ''' Deletes the child key first and then its parent, because DeleteSubKey refuses a key that
    ''' still has subkeys; passing True makes a missing key throw.
    ''' </summary>
    Public Shared Function DeleteRegKey(ByVal strHKEY, ByVal strRegCategorie, ByVal strRegKey, ByVal strRegKeySub) As Boolean
        ' Any exception jumps to L1, which sets False and resumes at the statement after the
        ' failing one, so a failed child delete still lets the parent delete run; the result is
        ' True only if no step threw.
        On Error GoTo L1
        DeleteRegKey = True
        Select Case UCase(strHKEY)
            Case "LOCAL", "HKEY_LOCAL_MACHINE"
                My.Computer.Registry.LocalMachine.DeleteSubKey(strRegCategorie & "\" & strRegKey & "\" & strRegKeySub, True)
                My.Computer.Registry.LocalMachine.DeleteSubKey(strRegCategorie & "\" & strRegKey, True)
            Case "USER", "HKEY_CURRENT_USER"
                My.Computer.Registry.CurrentUser.DeleteSubKey(strRegCategorie & "\" & strRegKey & "\" & strRegKeySub, True)
                My.Computer.Registry.CurrentUser.DeleteSubKey(strRegCategorie & "\" & strRegKey, True)
            Case Else
        End Select
        Exit Function
L1:
        DeleteRegKey = False
        Resume Next
    End Function
#End Region
    

End Class
