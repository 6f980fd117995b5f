' Wraps Win32 registry and environment-string calls from advapi32 and kernel32 behind methods that
' take a root key from HKeyEnum plus a section path. Each registry method clears the shared error
' object, opens or creates the key, makes its API calls, closes the handle, and on a nonzero
' status stores the code, a system message and a source name in that object, which callers then
' read through RegError. Reads first learn a value's type and size, then call the matching typed
' query (string, DWORD or bytes) and wrap the result in clsGSRegSetting objects. Writes choose the
' registry type from the runtime type of the object passed in. New must create the error object
' before any method is called.
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Public Class clsGSRegistry
    'Registry API Declares
    Private Const ERROR_NO_MORE_ITEMS As Long = 259
    Private Const REG_NONE As Long = 0
    Private Const REG_SZ As Long = 1
    Private Const REG_EXPAND_SZ As Long = 2
    Private Const REG_BINARY As Long = 3
    Private Const REG_DWORD As Long = 4
    ''' <summary>
    ''' This has the same value, 4, as REG_DWORD, so the Select Case branches that test it are the
    ''' ones that catch ordinary DWORD values.
    ''' </summary>
    Private Const REG_DWORD_LITTLE_ENDIAN As Long = 4
    Private Const REG_DWORD_BIG_ENDIAN As Long = 5
    Private Const REG_LINK As Long = 6
    Private Const REG_MULTI_SZ As Long = 7
    Private Const REG_RESOURCE_LIST As Long = 8
    Private Const REG_FULL_RESOURCE_DESCRIPTOR As Long = 9
    Private Const REG_RESOURCE_REQUIREMENTS_LIST As Long = 10
    Private Const REG_OPTION_NON_VOLATILE As Long = 0

    ''' <summary>
    ''' These access-right bits are passed as samDesired, and each method asks only for the rights
    ''' its calls need, for example enumerate plus query in GetSubSectionNames.
    ''' </summary>
    Private Const KEY_QUERY_VALUE As Long = &H1
    Private Const KEY_SET_VALUE As Long = &H2
    Private Const KEY_CREATE_SUB_KEY As Long = &H4
    Private Const KEY_ENUMERATE_SUB_KEYS As Long = &H8

    ''' <summary>
    ''' Only GetErrorDescription calls this, with the system-message flag, so the source and
    ''' argument pointers are passed as 0.
    ''' </summary>
    Private Declare Function FormatMessage Lib "kernel32" _
        Alias "FormatMessageA" _
        (ByVal dwFlags As Long, _
        ByVal lpSource As String, _
        ByVal dwMessageId As Long, _
        ByVal dwLanguageId As Long, _
        ByVal lpBuffer As String, _
        ByVal nSize As Long, _
        ByVal Arguments As Long) As Long
    ''' <summary>
    ''' The name length is ByRef because it goes in as the buffer size in characters and comes back
    ''' as the length of the copied name without its terminator, which GetSubSectionNames cuts with
    ''' Left$.
    ''' </summary>
    Private Declare Function RegEnumKeyEx Lib "advapi32.dll" _
        Alias "RegEnumKeyExA" _
        (ByVal hKey As Long, _
         ByVal dwIndex As Long, _
         ByVal lpName As String, _
         ByRef lpcbName As Integer, _
         ByVal lpReserved As Long, _
         ByVal lpClass As String, _
         ByVal lpcbClass As Long, _
         ByVal lpftLastWriteTime As FILETIME) As Long
    ''' <summary>
    ''' The name size and data size are both in/out counts, and lpData is a ByRef Byte, so passing
    ''' the first element of a byte array hands the API that array's storage.
    ''' </summary>
    Private Declare Function RegEnumValue Lib "advapi32.dll" _
        Alias "RegEnumValueA" _
        (ByVal hKey As Long, _
         ByVal dwIndex As Long, _
         ByVal lpValueName As String, _
         ByRef lpcbValueName As Integer, _
         ByVal lpReserved As Long, _
         ByRef lpType As Integer, _
         ByRef lpData As Byte, _
         ByRef lpcbData As Integer) As Long
    ''' <summary>
    ''' Every method that opens an existing key goes through this declaration, which, unlike the
    ''' ANSI-aliased ones, is Public and uses the Auto character set and IntPtr handles.
    ''' </summary>
    Public Declare Auto Function RegOpenKeyEx Lib "advapi32.dll" (ByVal hKey As IntPtr, _
           ByVal lpSubKey As String, _
           ByVal ulOptions As Int32, _
           ByVal samDesired As Int32, _
           ByRef phkResult As IntPtr) As Int32
    Private Declare Function RegCloseKey Lib "advapi32.dll" _
        (ByVal hKey As Long) _
        As Long
    Private Declare Function RegCreateKeyEx Lib "advapi32.dll" _
        Alias "RegCreateKeyExA" _
        (ByVal hKey As Long, _
         ByVal lpSubKey As String, _
         ByVal Reserved As Long, _
         ByVal lpClass As String, _
         ByVal dwOptions As Long, _
         ByVal samDesired As Long, _
         ByVal lpSecurityAttributes As Long, _
         ByRef phkResult As Long, _
         ByRef lpdwDisposition As Integer) As Long
    ''' <summary>
    ''' The four RegQueryValueExA declarations differ only in the lpData type, so one API call can
    ''' fill a string buffer, an Integer, a byte array, or nothing at all.
    ''' </summary>
    Private Declare Function RegQueryValueExString Lib "advapi32.dll" _
        Alias "RegQueryValueExA" _
        (ByVal hKey As Long, _
         ByVal lpValueName As String, _
         ByVal lpReserved As Long, _
         ByRef lpType As Integer, _
         ByVal lpData As String, _
         ByRef lpcbData As Integer) As Long
    Private Declare Function RegQueryValueExLong Lib "advapi32.dll" _
        Alias "RegQueryValueExA" _
        (ByVal hKey As Long, _
         ByVal lpValueName As String, _
         ByVal lpReserved As Long, _
         ByRef lpType As Integer, _
         ByRef lpData As Integer, _
         ByRef lpcbData As Integer) As Long
    Private Declare Function RegQueryValueExByte Lib "advapi32.dll" _
        Alias "RegQueryValueExA" _
        (ByVal hKey As Long, _
         ByVal lpValueName As String, _
         ByVal lpReserved As Long, _
         ByRef lpType As Integer, _
         ByRef lpData As Byte, _
         ByRef lpcbData As Integer) As Long
    ''' <summary>
    ''' Passing 0 as lpData makes the API report only the type and required size, and ReadSetting
    ''' uses this probe before it allocates a buffer.
    ''' </summary>
    Private Declare Function RegQueryValueExNULL Lib "advapi32.dll" _
        Alias "RegQueryValueExA" _
        (ByVal hKey As Long, _
         ByVal lpValueName As String, _
         ByVal lpReserved As Long, _
         ByRef lpType As Integer, _
         ByVal lpData As Long, _
         ByRef lpcbData As Integer) As Long
    ''' <summary>
    ''' The three RegSetValueExA declarations mirror the query variants, one each for string,
    ''' Integer and byte data, with cbData giving the byte count to store.
    ''' </summary>
    Private Declare Function RegSetValueExString Lib "advapi32.dll" _
        Alias "RegSetValueExA" _
        (ByVal hKey As Long, _
         ByVal lpValueName As String, _
         ByVal lpReserved As Long, _
         ByVal dwType As Long, _
         ByVal lpValue As String, _
         ByVal cbData As Long) As Long
    Private Declare Function RegSetValueExLong Lib "advapi32.dll" _
        Alias "RegSetValueExA" _
        (ByVal hKey As Long, _
         ByVal lpValueName As String, _
         ByVal lpReserved As Long, _
         ByVal dwType As Long, _
         ByRef lpValue As Integer, _
         ByVal cbData As Long) As Long
    Private Declare Function RegSetValueExByte Lib "advapi32.dll" _
        Alias "RegSetValueExA" _
        (ByVal hKey As Long, _
         ByVal lpValueName As String, _
         ByVal lpReserved As Long, _
         ByVal dwType As Long, _
         ByRef lpValue As Byte, _
         ByVal cbData As Long) As Long
    ''' <summary>
    ''' Callers pass 0 (a null pointer) in every slot they don't want and a variable only in the
    ''' slot they read, so which position a variable occupies decides what it receives.
    ''' </summary>
    Private Declare Function RegQueryInfoKey Lib "advapi32.dll" _
        Alias "RegQueryInfoKeyA" _
        (ByVal hKey As Long, _
         ByVal lpClass As String, _
         ByVal lpcbClass As Long, _
         ByVal lpReserved As Long, _
         ByRef lpcSubKeys As Integer, _
         ByRef lpcbMaxSubKeyLen As Integer, _
         ByRef lpcbMaxClassLen As Integer, _
         ByRef lpcValues As Integer, _
         ByRef lpcbMaxValueNameLen As Integer, _
         ByRef lpcbMaxValueLen As Integer, _
         ByRef lpcbSecurityDescriptor As Integer, _
         ByVal lpftLastWriteTime As FILETIME) As Long
    Private Declare Function RegDeleteKey Lib "advapi32.dll" _
        Alias "RegDeleteKeyA" _
        (ByVal hKey As Long, _
         ByVal lpSubKey As String) As Long
    Private Declare Function RegDeleteValue Lib "advapi32.dll" _
        Alias "RegDeleteValueA" _
        (ByVal hKey As Long, _
         ByVal lpValueName As String) As Long
    ''' <summary>
    ''' When the buffer is too small the API returns the size it needs, terminator included, so
    ''' callers first probe with an empty buffer and then call again with a buffer of that size.
    ''' </summary>
    Private Declare Function ExpandEnvironmentStrings Lib "kernel32" _
        Alias "ExpandEnvironmentStringsA" _
        (ByVal lpSrc As String, _
         ByVal lpDst As String, _
         ByVal nSize As Long) As Long
    ''' <summary>
    ''' ExpandEnvString reads this right after a failed expansion so that the thread's last error
    ''' still belongs to that call.
    ''' </summary>
    Private Declare Function GetLastError Lib "kernel32" () As Long

    Private Declare Sub MoveMemory Lib "kernel32" Alias _
        "RtlMoveMemory" (ByVal Destination As String, _
        ByVal Source As String, ByVal Length As Long)
    ''' <summary>
    ''' A single error object is shared by every method, and each registry method clears it on entry
    ''' so that it describes only the latest call; ExpandEnvString does not clear it.
    ''' </summary>
    Private mvarRegError As clsGSError

    ''' <summary>
    ''' Both RegQueryInfoKey and RegEnumKeyEx take this structure, but no method here reads its
    ''' contents.
    ''' </summary>
    Private Structure FILETIME
        Dim dwLowDateTime As Long
        Dim dwHighDateTime As Long
    End Structure

    Private Const mClassName As String = "clsGSRegistry"
    ''' <summary>
    ''' These are the predefined root key handles, passed straight through as hKey, so every Section
    ''' path is relative to one of them.
    ''' </summary>
    Public Enum HKeyEnum
        ClassesRoot = &H80000000
        CurrentUser = &H80000001
        LocalMachine = &H80000002
        Users = &H80000003
        PerformanceData = &H80000004
        CurrentConfig = &H80000005
        DynData = &H80000006
    End Enum
    ''' <summary>
    ''' WriteSetting tags each value it stores with one of these types and passes that tag to the
    ''' API as dwType.
    ''' </summary>
    Public Enum RegDataTypes
        UnknownDataType = REG_NONE
        Text = REG_SZ
        TextUnexpEnviron = REG_EXPAND_SZ
        BinaryData = REG_BINARY
        Numeric_Long = REG_DWORD
        MultipleText = REG_MULTI_SZ
    End Enum

    ReadOnly Property ClassName() As String
        Get
            ClassName = mClassName
        End Get
    End Property

    ''' <summary>
    ''' This returns the shared object itself, not a snapshot, so its fields change on the next call
    ''' to any method.
    ''' </summary>
    ReadOnly Property RegError() As clsGSError
        Get
            RegError = mvarRegError
        End Get
    End Property

    ''' <summary>
    ''' FormatMessage writes the system text for the code into a buffer of 512 null characters and
    ''' returns the number of characters written, 0 on failure, and Left keeps only those. The
    ''' width-mask flag asks for the message without its embedded line breaks.
    ''' </summary>
    Private Function GetErrorDescription(ByVal ErrNumber As Long) As String
        Dim Desc As String = StrDup(512, Chr(0))
        Dim DescLen As Long
        Const FORMAT_MESSAGE_FROM_SYSTEM As Long = &H1000
        Const FORMAT_MESSAGE_MAX_WIDTH_MASK As Long = &HFF
        Const LANG_NEUTRAL As Long = &H0

        DescLen = FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM Or FORMAT_MESSAGE_MAX_WIDTH_MASK, 0&, ErrNumber, LANG_NEUTRAL, Desc, 512, 0)
        If DescLen Then
            GetErrorDescription = Left(Desc, DescLen)
        Else
            GetErrorDescription = vbNullString
        End If
    End Function

    ''' <summary>
    ''' Returns True only when expansion changes the text, that is, when it holds a %name% that
    ''' resolves. For example "%TEMP%\x" expands to a different path and gives True, while "abc"
    ''' comes back unchanged and gives False. If either API call returns 0, the function keeps its
    ''' default of False.
    ''' </summary>
    Private Function IsUnexpEnviron(ByVal StringToCheck As String) As Boolean
        Dim LenEval As Long
        Dim EvalLen As Integer
        Dim EvalStr As String

        ' EvalLen is still 0 here, so this call only returns the size needed, terminator included.
        LenEval = ExpandEnvironmentStrings(StringToCheck, vbNullString, EvalLen)

        If LenEval Then
            EvalLen = CInt(LenEval)
            EvalStr = StrDup(EvalLen, Chr(0))
            LenEval = ExpandEnvironmentStrings(StringToCheck, EvalStr, EvalLen)
            If LenEval Then
                ' The API copies the terminator into the buffer, so the text is cut at the first
                ' null before it is compared with the input.
                EvalLen = InStr(EvalStr, vbNullChar)
                If EvalLen Then EvalStr = Left$(EvalStr, EvalLen - 1)
                IsUnexpEnviron = (EvalStr <> StringToCheck)
            End If
        End If
    End Function

    ''' <summary>
    ''' Uses the same two-call size-then-fill pattern as IsUnexpEnviron but returns the expanded
    ''' text. On failure it returns vbNullString and fills RegError only when GetLastError is
    ''' nonzero; it does not clear RegError first, so an earlier error can remain there.
    ''' </summary>
    Public Function ExpandEnvString(ByVal EnvString As String) As String
        Dim lResult As Long
        Dim iLen As Integer
        Dim sBuff As String

        sBuff = ""
        lResult = ExpandEnvironmentStrings(EnvString, vbNullString, iLen)

        If lResult Then
            iLen = lResult
            sBuff = StrDup(iLen, Chr(0))
            lResult = ExpandEnvironmentStrings(EnvString, sBuff, iLen)
            If lResult Then
                iLen = InStr(sBuff, vbNullChar)
                If iLen Then sBuff = Left$(sBuff, iLen - 1)
            End If
        End If

        If lResult Then
            ExpandEnvString = sBuff
        Else
            ExpandEnvString = vbNullString
            lResult = GetLastError()
            If lResult Then
                mvarRegError.Number = lResult
                mvarRegError.Description = GetErrorDescription(lResult)
                mvarRegError.Source = "clsGSRegistry.ExpandEnvString"
            End If
        End If
    End Function

    ''' <summary>
    ''' Opens the key with query rights only and asks RegQueryInfoKey for the subkey count alone. A
    ''' failure in either the open or the query gives -1, and the status from whichever step failed
    ''' goes to RegError.
    ''' </summary>
    Public Function HasSubSections(ByVal hKey As HKeyEnum, _
                                   ByVal Section As String) As Long
        'Returns number of sub sections (-1 IF error occured - check RegError prop)
        Dim regKey As Long
        Dim fTime As FILETIME
        Dim ResultVal As Long
        Dim SubSectionCount As Long

        mvarRegError.Clear()
        ResultVal = RegOpenKeyEx(hKey, Section, 0&, _
                                 KEY_QUERY_VALUE, regKey)
        If ResultVal = 0& Then
            ResultVal = RegQueryInfoKey(regKey, vbNullString, _
                                        0&, 0&, SubSectionCount, _
                                        0&, 0&, 0&, 0&, _
                                        0&, 0&, fTime)
            ' The handle is closed before the status is examined, so it is released even when the
            ' query fails.
            RegCloseKey(regKey)
        End If

        If ResultVal = 0& Then
            HasSubSections = SubSectionCount
        Else
            HasSubSections = -1
            mvarRegError.Number = ResultVal
            mvarRegError.Description = GetErrorDescription(ResultVal)
            mvarRegError.Source = "clsGSRegistry.HasSubSections"
        End If
    End Function

    ''' <summary>
    ''' Follows the same open, query, close and -1-on-error pattern as HasSubSections, but reads the
    ''' count of values in the key.
    ''' </summary>
    Public Function HasSettings(ByVal hKey As HKeyEnum, _
                                ByVal Section As String) As Long
        'Returns number of settings (-1 if error occured, check RegError prop)
        Dim regKey As Long
        Dim fTime As FILETIME
        Dim ResultVal As Long
        Dim ValueCount As Long

        mvarRegError.Clear()
        ResultVal = RegOpenKeyEx(hKey, Section, 0&, _
                                 KEY_QUERY_VALUE, regKey)
        If ResultVal = 0& Then
            ResultVal = RegQueryInfoKey(regKey, vbNullString, _
                                        0&, 0&, 0&, 0&, 0&, _
                                        ValueCount, 0&, 0&, _
                                        0&, fTime)
            RegCloseKey(regKey)
        End If

        If ResultVal = 0& Then
            HasSettings = ValueCount
        Else
            HasSettings = -1
            mvarRegError.Number = ResultVal
            mvarRegError.Description = GetErrorDescription(ResultVal)
            mvarRegError.Source = "clsGSRegistry.HasSettings"
        End If
    End Function

    ''' <summary>
    ''' Returns the names of a key's direct subkeys in enumeration order, or Nothing with RegError
    ''' filled if the open, the size query or any enumeration fails with a status other than
    ''' end-of-items.
    ''' </summary>
    Public Function GetSubSectionNames(ByVal hKey As HKeyEnum, _
                                       ByVal Section As String) As Collection
        Dim RetVal As Integer
        Dim SubKey As Long
        Dim SSIndex As Long
        Dim SubKeys As Long
        Dim Buffer As String
        Dim ResultVal As Long
        Dim fTime As FILETIME
        Dim Result As New Collection

        mvarRegError.Clear()
        ResultVal = RegOpenKeyEx(hKey, Section, 0&, _
                                 KEY_ENUMERATE_SUB_KEYS Or KEY_QUERY_VALUE, SubKey)
        If ResultVal = 0& Then
            ' SubKeys sits in the longest-subkey-name slot, so it receives a name length, not a
            ' count.
            ResultVal = RegQueryInfoKey(SubKey, vbNullString, _
                                        0&, 0&, 0&, SubKeys, _
                                        0&, 0&, 0&, 0&, 0&, fTime)
            ' The loop runs until RegEnumKeyEx returns nonzero, which after the last index is
            ' ERROR_NO_MORE_ITEMS.
            Do While ResultVal = 0&
                ' The size is reset on every pass because RegEnumKeyEx overwrites RetVal with the
                ' length it copied. The extra 1 leaves room for the terminator: if the longest
                ' name has 7 characters, each buffer holds 8.
                RetVal = SubKeys + 1
                Buffer = StrDup(RetVal, Chr(0))
                ResultVal = RegEnumKeyEx(SubKey, SSIndex, Buffer, _
                                         RetVal, 0&, vbNullString, _
                                         0&, fTime)
                If ResultVal = 0& Then
                    SSIndex = SSIndex + 1
                    Result.Add(Left$(Buffer, RetVal))
                End If
            Loop
        End If

        ' Closes the handle only when the open produced one, whichever way the loop ended.
        If SubKey Then RegCloseKey(SubKey)

        If ResultVal = 0& Or ResultVal = ERROR_NO_MORE_ITEMS Then
            GetSubSectionNames = Result
        Else
            mvarRegError.Number = ResultVal
            mvarRegError.Description = GetErrorDescription(ResultVal)
            mvarRegError.Source = "clsGSRegistry.GetSubSectionNames"
        End If

        ' Clearing the local does not affect the reference already assigned to the return value.
        Result = Nothing
    End Function

    ''' <summary>
    ''' Enumerates every value under a key into clsGSRegSetting objects, each holding its name and
    ''' its data as a String, a String array, a Long or a Byte array by stored type. It returns the
    ''' collection on success or Nothing with RegError filled.
    ''' </summary>
    Public Function GetAllSettings(ByVal hKey As HKeyEnum, _
                                   ByVal Section As String) As Collection
        Dim KeyRetVal As Integer
        Dim HasOpenKey As Long
        Dim BufferSize As Long
        Dim Index As Long
        Dim ValuesSize As Long
        Dim ValType As Long
        Dim TempValType As Long
        Dim ResultVal As Long
        Dim TempBuff As String
        Dim RSet As clsGSRegSetting
        Dim lRetVal As Long
        Dim TempBytes() As Byte
        Dim ValuesNo As Integer
        Dim TempNum As Long
        Dim TempLBound As Long
        Dim TempUBound As Long
        Dim TempSetting As String
        Dim fTime As FILETIME
        Dim Result As New Collection

        mvarRegError.Clear()

        ResultVal = RegOpenKeyEx(hKey, Section, _
                                 CLng(0), KEY_QUERY_VALUE, HasOpenKey)
        If ResultVal = 0& Then
            ' ValuesNo lands in the longest-value-name slot and ValuesSize in the largest-data
            ' slot, so they are sizes, not counts.
            ResultVal = RegQueryInfoKey(HasOpenKey, vbNullString, _
                                        0&, 0&, 0&, 0&, 0&, 0&, _
                                        ValuesNo, ValuesSize, _
                                        0&, fTime)
            If ResultVal = 0& Then
                ' When the largest data size is 0 the loop is skipped and an empty collection is
                ' returned, so a key whose values all hold zero bytes also yields no settings.
                If ValuesSize > 0 Then
                    ' The extra 1 makes room for the terminator of the longest value name.
                    ValuesNo += 1
                    Do
                        ' Both sizes are reset on every pass because RegEnumValue overwrites them
                        ' with the actual name length and data size of the value it returns.
                        KeyRetVal = CInt(ValuesSize)
                        BufferSize = ValuesNo
                        TempBuff = StrDup(ValuesNo, Chr(0))
                        ReDim TempBytes(0 To ValuesSize - 1)
                        ' This call supplies the name, the type in TempNum and the data size in
                        ' KeyRetVal. Each typed branch below then queries the value again by name
                        ' with that size. TempBuff still carries trailing nulls, and the ANSI API
                        ' reads the name only up to the first null.
                        ResultVal = RegEnumValue(HasOpenKey, Index, _
                                                 TempBuff, BufferSize, _
                                                 0&, TempNum, TempBytes(0), KeyRetVal)
                        If ResultVal = 0& Then
                            RSet = New clsGSRegSetting
                            RSet.SettingName = Left$(TempBuff, BufferSize)
                            Select Case TempNum
                                Case REG_SZ, REG_EXPAND_SZ, REG_MULTI_SZ
                                    ' String data sizes include the terminator, so stored "abc"
                                    ' reports 4 bytes and Left keeps 3 characters.
                                    TempSetting = StrDup(KeyRetVal, Chr(0))
                                    ResultVal = RegQueryValueExString(HasOpenKey, _
                                                                      TempBuff, 0&, _
                                                                      TempNum, _
                                                                      TempSetting, _
                                                                      KeyRetVal)
                                    If ResultVal = 0& Then
                                        If TempNum <> REG_MULTI_SZ Then
                                            RSet.Setting = Left$(TempSetting, KeyRetVal - 1)
                                        Else
                                            ' For multi-strings, the scan walks back to the last
                                            ' non-null character, drops the trailing nulls and
                                            ' then splits on the inner nulls. For example, "a",
                                            ' null, "b", null, null is cut to "a", null, "b",
                                            ' which splits to {"a","b"}.
                                            TempLBound = Len(TempSetting)
                                            Do While TempLBound >= 1
                                                If Asc(Mid$(TempSetting, TempLBound, 1)) Then
                                                    TempSetting = Left$(TempSetting, TempLBound)
                                                    Exit Do
                                                Else
                                                    TempLBound = TempLBound - 1
                                                End If
                                            Loop
                                            RSet.Setting = Split(TempSetting, vbNullChar)
                                        End If
                                    End If
                                Case REG_DWORD_LITTLE_ENDIAN
                                    ' The constant REG_DWORD, whose value 4 equals the byte size
                                    ' of a DWORD, is passed as the data size.
                                    ResultVal = RegQueryValueExLong(HasOpenKey, _
                                                                    TempBuff, 0&, _
                                                                    TempNum, _
                                                                    lRetVal, _
                                                                    REG_DWORD)
                                    If ResultVal = 0& Then
                                        RSet.Setting = lRetVal
                                    End If
                                Case Else
                                    ' A zero-length value has no first element to pass and
                                    ' stays an empty array.
                                    ReDim TempBytes(0 To KeyRetVal - 1)
                                    If KeyRetVal > 0 Then ResultVal = RegQueryValueExByte(HasOpenKey, _
                                                                    TempBuff, 0&, _
                                                                    TempNum, _
                                                                    TempBytes(0), _
                                                                    KeyRetVal)
                                    If ResultVal = 0& Then
                                        RSet.Setting = TempBytes
                                    End If
                            End Select
                            ' The setting is added even when its typed query failed, but that
                            ' nonzero status then ends the loop and decides the return value
                            ' below. The index advances only after a successful enumeration.
                            Index += 1
                            Result.Add(RSet)
                            RSet = Nothing
                        End If
                    Loop While ResultVal = 0&
                End If
            End If
        End If

        ' A status of 0 or end-of-items returns the collection; any other status is recorded in
        ' RegError.
        If ResultVal = 0& Or ResultVal = ERROR_NO_MORE_ITEMS Then
            GetAllSettings = Result
        Else
            mvarRegError.Number = ResultVal
            mvarRegError.Description = GetErrorDescription(ResultVal)
            mvarRegError.Source = "clsGSRegistry.GetAllSettings"
            GetAllSettings = Nothing
        End If

        ' The handle is closed only after the result has been decided, on both the success and the
        ' error path.
        If HasOpenKey Then RegCloseKey(HasOpenKey)
        Result = Nothing
    End Function

    ''' <summary>
    ''' RegCreateKeyEx opens the key if it exists and creates it, persistent across restarts, if it
    ''' does not. The handle is closed at once, and the method returns the disposition the API
    ''' reported (new key or existing key), or 0 on failure.
    ''' </summary>
    Public Function CreateSection(ByVal hKey As HKeyEnum, _
                                  ByVal Section As String) As Long
        Dim lRetVal As Long
        Dim NewKey As Long
        Dim ResultVal As Long

        mvarRegError.Clear()

        ResultVal = RegCreateKeyEx(hKey, Section, CLng(0), vbNullString, _
                                   REG_OPTION_NON_VOLATILE, _
                                   KEY_CREATE_SUB_KEY, _
                                   0&, NewKey, lRetVal)
        If ResultVal = 0& Then
            RegCloseKey(NewKey)
            CreateSection = lRetVal
        Else
            mvarRegError.Number = ResultVal
            mvarRegError.Description = GetErrorDescription(ResultVal)
            mvarRegError.Source = "clsGSRegistry.CreateSection"
            CreateSection = 0&
        End If
    End Function

    ''' <summary>
    ''' Calls RegDeleteKey on the path relative to the root handle, without opening the key first.
    ''' It returns True on success and otherwise keeps its default of False and fills RegError.
    ''' </summary>
    Public Function DeleteSection(ByVal hKey As HKeyEnum, _
                                  ByVal Section As String) As Boolean
        Dim ResultVal As Long

        mvarRegError.Clear()
        ResultVal = RegDeleteKey(hKey, Section)
        If ResultVal = 0& Then
            DeleteSection = True
        Else
            mvarRegError.Number = ResultVal
            mvarRegError.Description = GetErrorDescription(ResultVal)
            mvarRegError.Source = "clsGSRegistry.DeleteSection"
        End If
    End Function

    ''' <summary>
    ''' First probes the value with a null data pointer to get its stored type and byte size, then
    ''' reads it with the query variant matching that type. It returns the setting on success, or
    ''' Nothing with RegError filled if the open, the probe or the read fails.
    ''' </summary>
    Public Function ReadSetting(ByVal hKey As HKeyEnum, _
                                ByVal Section As String, _
                                ByVal SettingName As String) As clsGSRegSetting
        Dim ValueLen As Integer
        Dim ValueType As RegDataTypes
        Dim HasOpenKey As Integer
        Dim ResultVal As Long
        Dim TempBuff As String
        Dim TempLong As Long
        Dim TempBytes() As Byte
        Dim RSet As clsGSRegSetting
        Dim TempLBound As Long

        mvarRegError.Clear()
        RSet = New clsGSRegSetting
        ValueLen = 0

        ResultVal = RegOpenKeyEx(hKey, Section, 0&, KEY_QUERY_VALUE, HasOpenKey)
        If ResultVal = 0& Then
            ResultVal = RegQueryValueExNULL(HasOpenKey, SettingName, 0&, _
                                            ValueType, 0&, ValueLen)

            If ResultVal = 0& Then
                RSet = New clsGSRegSetting
                RSet.SettingName = SettingName
                RSet.Setting = ""
                Select Case ValueType
                    Case REG_SZ, REG_EXPAND_SZ, REG_MULTI_SZ
                        ' ANSI string data has one byte per character, so a buffer of ValueLen
                        ' characters fits the reported byte size.
                        TempBuff = StrDup(ValueLen, Chr(0))
                        ResultVal = RegQueryValueExString(HasOpenKey, SettingName, _
                                                          0&, ValueType, TempBuff, _
                                                          ValueLen)
                        If ResultVal = 0& Then
                            If ValueType <> REG_MULTI_SZ Then
                                ' The terminator is dropped only when the buffer's last character
                                ' is null. For example, "abc" stored with its terminator gives a
                                ' 4-character buffer and Left keeps 3, while data stored without a
                                ' terminator is taken whole.
                                If Len(TempBuff) > 0 Then
                                    If Asc(Right(TempBuff, 1)) = 0 Then
                                        RSet.Setting = Left$(TempBuff, ValueLen - 1)
                                    Else
                                        RSet.Setting = TempBuff
                                    End If
                                Else
                                    RSet.Setting = ""
                                End If
                            Else
                                ' Applies the same backward trim of trailing nulls and split on
                                ' inner nulls as GetAllSettings.
                                TempLBound = Len(TempBuff)
                                Do While TempLBound >= 1
                                    If Asc(Mid$(TempBuff, TempLBound, 1)) Then
                                        TempBuff = Left$(TempBuff, TempLBound)
                                        Exit Do
                                    Else
                                        TempLBound = TempLBound - 1
                                    End If
                                Loop
                                RSet.Setting = Split(TempBuff, vbNullChar)
                            End If
                        End If
                    Case REG_DWORD_LITTLE_ENDIAN
                        ' The stored type came from the probe, so this branch runs for ordinary
                        ' DWORD values and reads exactly 4 bytes into TempLong.
                        ResultVal = RegQueryValueExLong(HasOpenKey, SettingName, _
                                                        0&, ValueType, _
                                                        TempLong, REG_DWORD)
                        If ResultVal = 0& Then RSet.Setting = TempLong

                    Case Else
                        ' A zero-length value has no first element to pass and stays an
                        ' empty array.
                        ReDim TempBytes(0 To ValueLen - 1)
                        If ValueLen > 0 Then ResultVal = RegQueryValueExByte(HasOpenKey, SettingName, _
                                                        0&, ValueType, _
                                                        TempBytes(0), ValueLen)
                        If ResultVal = 0& Then RSet.Setting = TempBytes
                End Select
            End If
        End If

        If ResultVal = 0& Then
            ReadSetting = RSet
        Else
            mvarRegError.Number = ResultVal
            mvarRegError.Description = GetErrorDescription(ResultVal)
            mvarRegError.Source = "clsGSRegistry.ReadSetting"
        End If
    End Function

    ''' <summary>
    ''' Chooses the registry type from the runtime type of Setting, creates the key if it is
    ''' missing, and stores the value. It returns the disposition from RegCreateKeyEx on success and
    ''' 0 on any failure, with RegError filled. Runtime errors are caught and copied into RegError
    ''' instead of propagating.
    ''' </summary>
    Public Function WriteSetting(ByVal hKey As HKeyEnum, _
                                 ByVal Section As String, _
                                 ByVal SettingName As String, _
                                 ByVal Setting As Object) As Long
        Dim TempVal As Long
        Dim TempBytes() As Byte
        Dim DataType As RegDataTypes
        Dim hKeyHandle As Long
        Dim DumVar As Long
        Dim TempBuff As String
        Dim TempStr As String = ""
        Dim TempLong2Set As Integer
        Dim ResultVal As Long

        mvarRegError.Clear()

        On Error GoTo LocalError

        ' The test checks the array flag bit of VarType, so the inner cases see the element type
        ' combined with that flag.
        If VarType(Setting) And vbArray Then
            Select Case True
                Case VarType(Setting) = (vbArray Or vbByte)  'Byte array
                    DataType = RegDataTypes.BinaryData
                    TempBytes = Setting
                Case VarType(Setting) = (vbArray Or vbString)  'String array
                    DataType = RegDataTypes.MultipleText
                    For DumVar = LBound(Setting) To UBound(Setting)
                        ' Each element is followed by a null, and the extra null after the loop
                        ' ends the list, so {"a","b"} becomes "a", null, "b", null, null.
                        TempStr &= Setting(DumVar) & vbNullChar
                    Next DumVar
                    TempStr &= vbNullChar
                Case Else
                    ' Assigning an empty string to the Long DumVar raises a conversion error,
                    ' which the On Error handler sends to LocalError. Unsupported types therefore
                    ' end with a return of 0 and the error recorded.
                    DumVar = ""
            End Select
        Else
            Select Case VarType(Setting)
                Case vbInteger, vbLong, vbBoolean
                    'Long Integer
                    DataType = RegDataTypes.Numeric_Long
                    ' Integer, Long and Boolean values are all narrowed to a 32-bit Integer for
                    ' storage as a DWORD.
                    TempLong2Set = CLng(Setting)
                Case vbString
                    TempStr = CStr(Setting)
                    ' A string that expansion would change is stored as expandable text; any other
                    ' string is stored as plain text.
                    If IsUnexpEnviron(TempStr) Then
                        DataType = RegDataTypes.TextUnexpEnviron
                    Else
                        DataType = RegDataTypes.Text
                    End If
                Case Else
                    DumVar = ""
            End Select
        End If

        ' Because the key is created when absent, a write needs no earlier CreateSection. DumVar
        ' receives the disposition, which becomes the return value.
        ResultVal = RegCreateKeyEx(hKey, Section, CLng(0), vbNullString, _
                                   REG_OPTION_NON_VOLATILE, KEY_SET_VALUE, 0&, _
                                   hKeyHandle, DumVar)
        If ResultVal = 0& Then
            Select Case DataType
                Case RegDataTypes.BinaryData
                    ' The first element passes the array's storage, and the length is the element
                    ' count, which equals the byte count for a Byte array.
                    ResultVal = RegSetValueExByte(hKeyHandle, SettingName, 0&, _
                                                   DataType, TempBytes(0), _
                                                   UBound(TempBytes) - LBound(TempBytes) + 1)
                Case RegDataTypes.Numeric_Long
                    ResultVal = RegSetValueExLong(hKeyHandle, SettingName, 0&, _
                                                   DataType, TempLong2Set, _
                                                   Len(TempLong2Set))
                Case RegDataTypes.Text, RegDataTypes.TextUnexpEnviron, RegDataTypes.MultipleText
                    TempBuff = TempStr
                    ' An empty string is replaced by a single null character so that the call
                    ' stores one byte instead of zero.
                    If TempBuff = "" Then TempBuff = vbNullChar
                    ResultVal = RegSetValueExString(hKeyHandle, SettingName, 0&, _
                                                     DataType, TempBuff, Len(TempBuff))
                Case Else
                    DumVar = ""
            End Select
        End If

        ' A nonzero status from either creating the key or setting the value replaces the
        ' disposition with 0 and is recorded in RegError.
        If ResultVal Then
            DumVar = 0
            mvarRegError.Number = ResultVal
            mvarRegError.Description = GetErrorDescription(ResultVal)
            mvarRegError.Source = "clsGSRegistry.WriteSetting"
        End If

ExitProc:
        WriteSetting = DumVar
        Exit Function

' Besides the number and description, this handler copies the help and last-DLL-error details of
' the runtime error, then returns 0 through ExitProc.
LocalError:
        mvarRegError.Number = Err.Number
        mvarRegError.Description = Err.Description
        mvarRegError.HelpContext = Err.HelpContext
        mvarRegError.LastDllError = Err.LastDllError
        mvarRegError.HelpFile = Err.HelpFile
        mvarRegError.Source = "clsGSRegistry.WriteSetting"

        DumVar = 0
        Resume ExitProc
    End Function

    ''' <summary>
    ''' Opens the key with set-value rights, deletes the named value, and closes the handle whether
    ''' or not the delete succeeded. It returns True only when both steps succeed; otherwise it
    ''' fills RegError.
    ''' </summary>
    Public Function DeleteSetting(ByVal hKey As HKeyEnum, _
                                  ByVal Section As String, _
                                  ByVal SettingName As String) As Boolean
        DeleteSetting = False
        mvarRegError.Clear()

        Dim ResultVal As Long
        Dim HasOpenKey As Long

        ResultVal = RegOpenKeyEx(hKey, Section, 0&, KEY_SET_VALUE, HasOpenKey)
        If ResultVal = 0& Then
            ResultVal = RegDeleteValue(HasOpenKey, SettingName)
            RegCloseKey(HasOpenKey)
        End If

        If ResultVal = 0& Then
            DeleteSetting = True
        Else
            mvarRegError.Number = ResultVal
            mvarRegError.Description = GetErrorDescription(ResultVal)
            mvarRegError.Source = "clsGSRegistry.DeleteSetting"
        End If
    End Function

    ''' <summary>
    ''' Every method writes to or clears this object without checking it, so it must exist before
    ''' any call.
    ''' </summary>
    Public Sub New()
        mvarRegError = New clsGSError
    End Sub

    Public Sub Finalize()
        mvarRegError = Nothing
    End Sub

End Class
