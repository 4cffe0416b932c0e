' Reads and writes registry values for the rest of the program by two routes. GetKeyValue and
' UpdateKey pass a root value through convertWIN322NETRegistryKey to get a
' Microsoft.Win32.RegistryKey and then use the managed registry API. GetKeyValueHex instead calls
' the ANSI advapi32 functions directly with a Win32 root handle such as HKEY_CURRENT_USER.
' Failures are not raised: GetKeyValue returns an empty string, UpdateKey returns False and
' GetKeyValueHex returns Nothing.
Option Strict Off
Option Explicit On
Module mLibApi32
	
	' ##ModelId=3A08592E023A
	' ##ModelId=3A08592E0249
	Private Const MODULE_NAME As String = "mLibApi32."
	
	'Registry Constants
	Public Const REG_SZ As Short = 1 ' Unicode nul terminated string
	Public Const REG_EXPAND_SZ As Short = 2 ' Unicode nul terminated string (with environment variable references)
	Public Const REG_DWORD As Short = 4 ' 32-bit number
	Public Const REG_OPTION_NON_VOLATILE As Short = 0 ' Key is preserved when system is rebooted
	' REGSAM Constants
	Public Const READ_CONTROL As Integer = &H20000
	Public Const KEY_QUERY_VALUE As Short = &H1S ' Required to query the values of a registry key
	Public Const KEY_SET_VALUE As Short = &H2S ' Required to create, delete, or set a registry value
	Public Const KEY_CREATE_SUB_KEY As Short = &H4S ' Required to create a subkey of a registry key
	Public Const KEY_ENUMERATE_SUB_KEYS As Short = &H8S ' Required to enumerate the subkeys of a registry key
	Public Const KEY_NOTIFY As Short = &H10S ' Required to request change notifications for a registry key or for subkeys of a registry key
	Public Const KEY_CREATE_LINK As Short = &H20S ' Reserved for system use
	''' <summary>
	''' Evaluates to &amp;H20019 (&amp;H20000 Or 1 Or 8 Or &amp;H10): read-control plus query,
	''' enumerate and notify rights.
	''' </summary>
	Public Const KEY_READ As Integer = READ_CONTROL Or KEY_QUERY_VALUE Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY
	''' <summary>
	''' Evaluates to &amp;H20006: read-control plus the set-value and create-subkey rights.
	''' </summary>
	Public Const KEY_WRITE As Integer = READ_CONTROL Or KEY_SET_VALUE Or KEY_CREATE_SUB_KEY
	Public Const KEY_EXECUTE As Integer = KEY_READ
	Public Const KEY_ALL_ACCESS As Integer = &H2003F
	' Return Codes
	Public Const ERROR_NONE As Short = 0
	Public Const ERROR_BADKEY As Short = 2
	Public Const ERROR_SUCCESS As Short = 0
	' Win32 predefined root keys
	Public Const HKEY_CURRENT_USER As Integer = &H80000001
	Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002
	
	' ##ModelId=3A0859100004
	Public Declare Function RegOpenKeyEx Lib "advapi32"  Alias "RegOpenKeyExA"(ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
	' ##ModelId=3A08591A0190
	Public Declare Function RegQueryValueEx Lib "advapi32"  Alias "RegQueryValueExA"(ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
	' ##ModelId=3A085925034E
	Public Declare Function RegCloseKey Lib "advapi32"  Alias "RegCloseKey"(ByVal hKey As Integer) As Integer
	
	Public Declare Function SendMessage Lib "user32"  Alias "SendMessageA"(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
	
	
	Private Structure SECURITY_ATTRIBUTES
		Dim nLength As Integer
		Dim lpSecurityDescriptor As Integer
		Dim bInheritHandle As Boolean
	End Structure
	
    ' ##ModelId=3A08591E00AA
    Public Function GetKeyValue(ByVal KeyRoot As Integer, ByRef KeyName As String, ByRef SubKeyRef As String) As String

        Dim KeyVal As String

        Dim objReg As Microsoft.Win32.RegistryKey
        Dim rgkey As Microsoft.Win32.RegistryKey = Nothing
        KeyVal = String.Empty

        ' KeyRoot is matched against CRegSettings.CST_HKEY members. An unmatched value leaves
        ' rgkey Nothing, so the OpenSubKey call below throws inside the Try and an empty string is
        ' returned.
        Call convertWIN322NETRegistryKey(KeyRoot, rgkey)
        Try
            ' Opened read-only; a missing key gives Nothing rather than an exception.
            objReg = rgkey.OpenSubKey(KeyName, False)
            If Not objReg Is Nothing Then
                Using objReg
                    ' Using closes the subkey after the read. GetValue returns Nothing for a
                    ' missing value name, and with Option Strict Off other stored types are
                    ' converted to String implicitly.
                    KeyVal = objReg.GetValue(SubKeyRef)
                End Using

            End If
        Catch ex As Exception
        End Try

        GetKeyValue = KeyVal
    End Function

    ''' <summary>
    ''' Returns the shared managed root key that matches a CST_HKEY member. Any other value sets
    ''' rKey to Nothing, which makes the caller's following registry call fail inside its Try.
    ''' </summary>
    Private Sub convertWIN322NETRegistryKey(ByVal HKey As CRegSettings.CST_HKEY, ByRef rKey As Microsoft.Win32.RegistryKey)

        Select Case HKey
            Case CRegSettings.CST_HKEY.HKEY_CLASSES_ROOT
                rKey = Microsoft.Win32.Registry.ClassesRoot
            Case CRegSettings.CST_HKEY.HKEY_CURRENT_USER
                rKey = Microsoft.Win32.Registry.CurrentUser
            Case CRegSettings.CST_HKEY.HKEY_LOCAL_MACHINE
                rKey = Microsoft.Win32.Registry.LocalMachine
            Case CRegSettings.CST_HKEY.HKEY_USERS
                rKey = Microsoft.Win32.Registry.Users
            Case CRegSettings.CST_HKEY.HKEY_PERFORMANCE_DATA
                rKey = Microsoft.Win32.Registry.PerformanceData
            Case CRegSettings.CST_HKEY.HKEY_CURRENT_CONFIG
                rKey = Microsoft.Win32.Registry.CurrentConfig
            Case CRegSettings.CST_HKEY.HKEY_DYN_DATA
                rKey = Microsoft.Win32.Registry.DynData
            Case Else
                rKey = Nothing
        End Select

    End Sub

    ' ##ModelId=3A08591E00AA
    Public Function GetKeyValueHex(ByVal KeyRoot As Integer, ByRef KeyName As String, ByRef SubKeyRef As String, Optional ByRef keyType As Boolean = True) As String

        Dim readcounter As Integer  'counters
        Dim hKey As Integer
        Dim KeyVal As String, KeyValSize As Integer
        Dim lReg As Integer
        Dim sNum As String
        Dim retval As String
        retval = String.Empty
        ' KeyRoot goes straight to RegOpenKeyEx, so it must be a Win32 root handle value such as
        ' HKEY_CURRENT_USER.
        lReg = RegOpenKeyEx(KeyRoot, KeyName, 0, KEY_READ, hKey)

        ' If the key cannot be opened, the result is Nothing.
        If lReg <> ERROR_SUCCESS Then
            retval = Nothing
        Else
            Dim valType As Integer
            ' A 1024-character buffer of nuls; KeyValSize goes in as its capacity and comes back
            ' as the number of bytes the value holds.
            KeyVal = New String(Chr(0), 1024)
            KeyValSize = 1024
            lReg = RegQueryValueEx(hKey, SubKeyRef, 0, valType, KeyVal, KeyValSize)
            If lReg = ERROR_SUCCESS Then

                ' Other value types, such as binary, match no case: the result stays an empty
                ' string and keyType keeps the value the caller passed.
                Select Case valType
                    Case REG_SZ, REG_EXPAND_SZ
                        ' The returned size counts the terminating nul, so one character is
                        ' dropped: "abc" comes back with size 4 and Left keeps 3.
                        KeyVal = Left(KeyVal, KeyValSize - 1)
                        retval = KeyVal
                        ' keyType tells the caller whether the result is text (True) or DWORD hex
                        ' digits (False).
                        keyType = True
                    Case REG_DWORD
                        KeyVal = Left(KeyVal, KeyValSize)
                        ' A DWORD is four little-endian bytes, so walking them from last to first
                        ' and padding each to two hex digits gives the number in normal order.
                        ' Example: stored bytes 78 56 34 12 produce "12345678".
                        For readcounter = Len(KeyVal) To 1 Step -1
                            sNum = Hex(Asc(Mid(KeyVal, readcounter, 1)))
                            If Len(sNum) < 2 Then
                                retval = retval & "0" & sNum
                            Else
                                retval = retval & sNum
                            End If
                        Next
                        keyType = False
                End Select
            Else
                ' When the query fails, the opened key is closed and Nothing is returned.
                GetKeyValueHex = Nothing
                lReg = RegCloseKey(hKey)
                Exit Function
            End If
        End If

        GetKeyValueHex = retval
        lReg = RegCloseKey(hKey)
    End Function
	
	'You Can Use Following Functions to Edit/Create any KEY
	' ##ModelId=3A08591E00FA
    Public Function UpdateKey(ByRef KeyRoot As Integer, ByRef KeyName As String, ByRef SubKeyName As String, ByRef SubKeyValue As String) As Boolean
        Dim regkey As SECURITY_ATTRIBUTES
        regkey.nLength = 50
        regkey.lpSecurityDescriptor = 0
        regkey.bInheritHandle = True

        Dim result As Boolean = False
        Dim rgkey As Microsoft.Win32.RegistryKey = Nothing
        Dim objReg As Microsoft.Win32.RegistryKey = Nothing

        ' Uses the same root translation as GetKeyValue; an unknown root makes CreateSubKey throw
        ' inside the Try, so False is returned.
        Call convertWIN322NETRegistryKey(KeyRoot, rgkey)
        Try

            ' CreateSubKey opens the key for writing if it exists and creates it otherwise.
            objReg = rgkey.CreateSubKey(KeyName)
            If Not objReg Is Nothing Then

                ' A String argument is stored as a REG_SZ value and replaces any existing value of
                ' that name.
                objReg.SetValue(SubKeyName, SubKeyValue)
                objReg.Close()
                result = True
            End If

        Catch ex As Exception
            ' Any exception, such as denied access, gives False, and the key is closed if it was
            ' opened.
            If Not objReg Is Nothing Then objReg.Close()
        End Try
        Return result

    End Function
	
End Module
