Option Strict Off
Option Explicit On
''' SUMMARY :  Registry Access to Save or Read Application Datas
''' 
Friend Class CRegSettings

    ' **************************************************************
    '  Registry constants
    ' **************************************************************
    Private Const REG_CREATED_NEW_KEY As Short = &H1S 'New Registry Key created
    Private Const REG_OPENED_EXISTING_KEY As Short = &H2S 'Existing Key opened
    Private Const REG_OPTION_RESERVED As Short = &H0S 'Parameter is reserved
    Private Const REG_OPTION_NON_VOLATILE As Short = &H0S 'Key is preserved when system is rebooted
    Private Const REG_OPTION_VOLATILE As Short = &H1S 'Key is not preserved when system is rebooted
    Private Const REG_OPTION_CREATE_LINK As Short = &H2S 'Created key is a symbolic link
    Private Const REG_OPTION_BACKUP_RESTORE As Short = &H4S 'open for backup or restore
    ' special options flag
    Private Const delete As Int32 = &H10000 'Delete rights
    Private Const READ_CONTROL As Int32 = &H20000 'Read control rights
    Private Const WRITE_DAC As Int32 = &H40000 'Write DAC rights
    Private Const WRITE_OWNER As Int32 = &H80000 'Write owner rights
    Private Const SYNCHRONIZE As Int32 = &H100000 'Use for synchronization
    Private Const STANDARD_RIGHTS_READ As Int32 = (READ_CONTROL)
    Private Const STANDARD_RIGHTS_WRITE As Int32 = (READ_CONTROL)
    Private Const STANDARD_RIGHTS_EXECUTE As Int32 = (READ_CONTROL)
    Private Const STANDARD_RIGHTS_REQUIRED As Int32 = &HF0000 'Standard rights
    Private Const STANDARD_RIGHTS_ALL As Int32 = &H1F0000 'All access
    Private Const SPECIFIC_RIGHTS_ALL As Short = &HFFFFS 'Access rights specific to an object
    ' predefined values for the SamDesired argument for the Reg api functions
    Private Const KEY_QUERY_VALUE As Short = &H1S 'Permission to query subkey data
    Private Const KEY_SET_VALUE As Short = &H2S 'Permission to set subkey data
    Private Const KEY_CREATE_SUB_KEY As Short = &H4S 'Permission to create subkeys
    Private Const KEY_ENUMERATE_SUB_KEYS As Short = &H8S 'Permission for enumerate subkeys
    Private Const KEY_NOTIFY As Short = &H10S 'Permission for change notification
    Private Const KEY_CREATE_LINK As Short = &H20S 'Permission to make a symbolic link
    Private Const KEY_READ As Int32 = (STANDARD_RIGHTS_READ Or KEY_QUERY_VALUE Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY)
    Private Const KEY_WRITE As Int32 = (STANDARD_RIGHTS_WRITE Or KEY_SET_VALUE Or KEY_CREATE_SUB_KEY)
    Private Const KEY_ALL_ACCESS As Int32 = (STANDARD_RIGHTS_ALL Or KEY_QUERY_VALUE Or KEY_SET_VALUE Or KEY_CREATE_SUB_KEY Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY Or KEY_CREATE_LINK) And (Not SYNCHRONIZE)
    Private Const KEY_EXECUTE As Int32 = (KEY_READ)
    Private Const ERROR_SUCCESS As Short = 0S
    Private Const ERROR_MORE_DATA As Short = 234 '  dderror
    Private Const REG_SZ As Short = 1 ' Unicode nul terminated string

    ''' <summary>
    ''' Win32 predefined root handles. The seven values run in ascending order from
    ''' &amp;H80000000 to &amp;H80000006.
    ''' </summary>
    Enum CST_HKEY
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
        HKEY_PERFORMANCE_DATA = &H80000004
        HKEY_CURRENT_CONFIG = &H80000005
        HKEY_DYN_DATA = &H80000006
    End Enum

    Private m_HKey As Integer
    Private m_MSubKey As String
    Private m_Company As String
    Private m_AppName As String
    ''' <summary>
    ''' Cached full key path, rebuilt by SubKeyNew whenever MSubKey, Company or AppName changes.
    ''' </summary>
    Private m_sSubKey As String

    Private Const defCompany As String = "Lormevan"
    Private defHKey As Integer
    Private Const defMSubKey As String = "Software"

    Private Sub Class_Initialize_Renamed()
        m_HKey = defHKey
        m_MSubKey = defMSubKey
        m_Company = defCompany
        ' The application name defaults to the ProductName of the executing assembly.
        m_AppName = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).ProductName
        SubKeyNew()
    End Sub

    Public Sub New()
        MyBase.New()
        ' This must run before Class_Initialize_Renamed, which copies defHKey into m_HKey;
        ' otherwise m_HKey would start at 0, which matches no root.
        defHKey = CST_HKEY.HKEY_CURRENT_USER
        Class_Initialize_Renamed()
    End Sub

    ''' SUMMARY :  Global registry
    ''' 
    Property hKey() As CST_HKEY
        Get
            hKey = m_HKey
        End Get
        Set(ByVal Value As CST_HKEY)
            ' This relies on the enum being contiguous and ascending as signed values.
            ' Anything outside it, such as 0, falls back to HKEY_CURRENT_USER.
            If Value >= CST_HKEY.HKEY_CLASSES_ROOT And Value <= CST_HKEY.HKEY_DYN_DATA Then
                m_HKey = Value
            Else
                m_HKey = defHKey
            End If
        End Set
    End Property

    ''' SUMMARY :  Default Sub Key for unique Settings
    ''' PARAM  :  string
    ''' 
    Property MSubKey() As String
        Get
            MSubKey = m_MSubKey
        End Get
        Set(ByVal Value As String)
            ' A non-zero length counts as True here. An empty or Nothing value restores the
            ' default, but a value of only spaces passes the test and is stored trimmed to an
            ' empty string.
            If Len(Value) Then
                m_MSubKey = Trim(Value)
            Else
                m_MSubKey = defMSubKey
            End If
            SubKeyNew()
        End Set
    End Property

    ''' SUMMARY :  Global registry
    ''' 
    Property Company() As String
        Get
            Company = m_Company
        End Get
        Set(ByVal Value As String)
            If Len(Value) Then
                m_Company = Trim(Value)
            Else
                m_Company = defCompany
            End If
            SubKeyNew()
        End Set
    End Property

    ''' SUMMARY :  Global registry
    ''' 
    Property AppName() As String
        Get
            AppName = m_AppName
        End Get
        Set(ByVal Value As String)
            ' empty value resets to the product name
            If Len(Value) Then
                m_AppName = Trim(Value)
            Else
                m_AppName = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).ProductName
            End If
            SubKeyNew()
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for a value that is not one of the seven roots.
    ''' </summary>
    Private Sub convertWIN322NETRegistryKey(ByVal HKeyValue As CST_HKEY, ByRef rKey As Microsoft.Win32.RegistryKey)
        Dim resKey As Microsoft.Win32.RegistryKey
        Select Case HKeyValue
            Case CST_HKEY.HKEY_CLASSES_ROOT
                resKey = Microsoft.Win32.Registry.ClassesRoot
            Case CST_HKEY.HKEY_CURRENT_USER
                resKey = Microsoft.Win32.Registry.CurrentUser
            Case CST_HKEY.HKEY_LOCAL_MACHINE
                resKey = Microsoft.Win32.Registry.LocalMachine
            Case CST_HKEY.HKEY_USERS
                resKey = Microsoft.Win32.Registry.Users
            Case CST_HKEY.HKEY_PERFORMANCE_DATA
                resKey = Microsoft.Win32.Registry.PerformanceData
            Case CST_HKEY.HKEY_CURRENT_CONFIG
                resKey = Microsoft.Win32.Registry.CurrentConfig
            Case CST_HKEY.HKEY_DYN_DATA
                resKey = Microsoft.Win32.Registry.DynData
            Case Else
                resKey = Nothing
        End Select
        rKey = resKey
    End Sub

    ''' <summary>
    ''' With Key, deletes that value under Section, and "*" selects the unnamed default value.
    ''' Without Key, Section is deleted as a value directly under the application key, not as a
    ''' subkey. Nothing is caught, so the True result only means no exception was raised.
    ''' </summary>
    Public Function DeleteSetting_Renamed(ByVal Section As String, Optional ByVal Key As String = "") As Boolean
        Dim winRegKey, resKey As Microsoft.Win32.RegistryKey
        Dim winRegSubKey As Microsoft.Win32.RegistryKey
        resKey = Nothing
        convertWIN322NETRegistryKey(m_HKey, resKey)
        If Len(Key) Then
            winRegSubKey = resKey.OpenSubKey(SubKey(Section), True)
            If Key = "*" Then Key = vbNullString
            Using winRegSubKey
                winRegSubKey.DeleteValue(Key)
            End Using
        Else
            winRegKey = resKey.OpenSubKey(SubKey(""), True)
            Using winRegKey
                winRegKey.DeleteValue(Section)
            End Using
        End If
        Return True
    End Function

    ''' <summary>
    ''' The root and AppName passed in stay set on the instance for every later call.
    ''' </summary>
    Public Function DeleteKey(ByVal hKey As Integer, ByVal AppName As String, ByVal Section As String, Optional ByVal Key As String = "") As Boolean
        Dim ret As Integer
        Me.hKey = hKey
        Me.AppName = AppName

        Dim winRegKey, resKey As Microsoft.Win32.RegistryKey
        Dim winRegSubKey As Microsoft.Win32.RegistryKey
        resKey = Nothing
        convertWIN322NETRegistryKey(m_HKey, resKey)

        If Len(Key) Then
            winRegSubKey = resKey.OpenSubKey(SubKey(Section), True)
            If Key = "*" Then Key = vbNullString
            Using winRegSubKey
                winRegSubKey.DeleteValue(Key)
            End Using
        Else
            winRegKey = resKey.OpenSubKey(SubKey(""), True)
            Using winRegKey
                winRegKey.DeleteValue(Section)
            End Using
        End If
        Return ret = ERROR_SUCCESS
    End Function

    ' Support of Win7 as admin and on terminal mode
    Public Function IsUserAdmin(ByVal hKey As Integer, ByVal AppName As String, ByVal Section As String) As Boolean
        Dim winRegKey As Microsoft.Win32.RegistryKey
        Dim winRegSubKey As Microsoft.Win32.RegistryKey
        winRegKey = Nothing
        convertWIN322NETRegistryKey(hKey, winRegKey)
        ' try to open the Software key for writing
        Try
            winRegSubKey = winRegKey.OpenSubKey(defMSubKey, True)
            IsUserAdmin = True
            winRegSubKey.Close()
        Catch ex As System.Security.SecurityException
            Return False
        End Try
    End Function

    ''' SUMMARY :  Get Setting for the given registry root and application
    ''' RETURN :  String
    Public Function GetSettingFromHKey(ByVal hKey As Integer, ByVal AppName As String, ByVal Section As String, ByVal Key As String, Optional ByVal Default_Renamed As String = "") As String
        ' Root and AppName persist on the instance after this call.
        Me.hKey = hKey
        Me.AppName = AppName
        GetSettingFromHKey = GetSetting_Renamed(Section, Key, Default_Renamed)
    End Function

    ''' SUMMARY :  Get numeric Setting for the given registry root and application
    ''' RETURN :  String
    ''' 
    Public Function GetSettingLongFromHKey(ByVal hKey As Integer, ByVal AppName As String, ByVal Section As String, ByVal Key As String, Optional ByVal Default_Renamed As String = "") As String
        Me.hKey = hKey
        Me.AppName = AppName
        GetSettingLongFromHKey = CStr(GetSettingLong(Section, Key, Default_Renamed))
    End Function

    ''' <summary>
    ''' Returns Default_Renamed, or -1 without one, when the root, subkey or value is missing. A
    ''' stored text that CInt cannot convert throws, because the conversion is outside the Try.
    ''' </summary>
    Public Function GetSettingLong(ByVal Section As String, ByVal Key As String, Optional ByVal Default_Renamed As String = "") As Integer
        Dim DefaultValue As Integer = -1
        If Len(Default_Renamed) Then DefaultValue = CInt(Default_Renamed)

        Dim sSub As Microsoft.Win32.RegistryKey
        Dim rKey As Microsoft.Win32.RegistryKey = Nothing
        convertWIN322NETRegistryKey(m_HKey, rKey)
        sSub = Nothing
        Try
            ' Failures while opening are swallowed and leave sSub as Nothing, which gives the
            ' default.
            sSub = rKey.OpenSubKey(SubKey(Section), False)
            ' "*" means the default (unnamed) value
            If Key = "*" Then Key = vbNullString
        Catch ex As Exception
        End Try
        If Not (sSub Is Nothing) Then
            ' With Option Strict Off, comparing against Nothing treats an empty string or a
            ' numeric 0 as equal, so such a value also yields the default.
            If sSub.GetValue(Key) <> Nothing Then
                DefaultValue = CInt(sSub.GetValue(Key))
            End If
            sSub.Close()
        End If
        Return DefaultValue
    End Function

    ''' <summary>
    ''' Every failure, including a missing root or subkey, returns Default_Renamed.
    ''' </summary>
    Public Function GetSetting_Renamed(ByVal Section As String, ByVal Key As String, Optional ByVal Default_Renamed As String = "") As String
        Dim Value As String

        Value = Default_Renamed

        Dim sSub As Microsoft.Win32.RegistryKey
        Dim rKey As Microsoft.Win32.RegistryKey = Nothing
        convertWIN322NETRegistryKey(m_HKey, rKey)
        sSub = Nothing
        Try
            sSub = rKey.OpenSubKey(SubKey(Section), False)
            ' "*" means the default (unnamed) value
            If Key = "*" Then Key = vbNullString
            If Not (sSub Is Nothing) Then
                ' An empty stored string compares equal to Nothing, so it also yields
                ' Default_Renamed.
                If sSub.GetValue(Key) <> Nothing Then
                    Value = CStr(sSub.GetValue(Key))
                End If
                sSub.Close()
            End If
        Catch ex As Exception
            If Not (sSub Is Nothing) Then sSub.Close()
        End Try
        Return Value
    End Function

    ''' SUMMARY :  Save Setting for the given registry root and application
    ''' RETURN :  Boolean
    ''' 
    Public Function SaveSettingToHKey(ByVal hKey As Integer, ByVal AppName As String, ByVal Section As String, ByVal Key As String, Optional ByVal Default_Renamed As String = "") As Boolean
        ' The last argument is the value that gets written.
        Me.hKey = hKey
        Me.AppName = AppName
        SaveSettingToHKey = SaveSetting_Renamed(Section, Key, Default_Renamed)
    End Function

    ''' SUMMARY :  Save Current Setting
    ''' RETURN :  Boolean
    ''' PARAM  :  String,String,String
    ''' 
    Public Function SaveSetting_Renamed(ByVal Section As String, ByVal Key As String, ByVal Setting As String) As Boolean
        Dim winRegKey, resKey As Microsoft.Win32.RegistryKey
        Dim winRegSubKey As Microsoft.Win32.RegistryKey
        resKey = Nothing
        convertWIN322NETRegistryKey(m_HKey, resKey)
        ' CreateSubKey creates every missing level of the path, or opens the path if it
        ' already exists.
        winRegSubKey = resKey.CreateSubKey(SubKey(Section))
        ' "*" means the default (unnamed) value
        If Key = "*" Then Key = vbNullString
        ' An empty Setting removes the value instead of storing "". Passing False makes the
        ' delete quiet when the value is absent. Reads then return their default, as they
        ' would for an empty value.
        If Len(Setting) = 0 Then
            winRegSubKey.DeleteValue(Key, False)
        Else
            winRegSubKey.SetValue(Key, Setting)
        End If
        winRegSubKey.Close()
        resKey.Close()
        Return True

    End Function

    ''' SUMMARY :  Define Current SubKey
    ''' RETURN :  String
    ''' Note   :  Add a Sub Section to the Subkey
    Private Function SubKey(Optional ByVal Section As String = "") As String
        If Len(Section) Then
            SubKey = m_sSubKey & "\" & Section
        Else
            SubKey = m_sSubKey
        End If
    End Function

    Private Sub SubKeyNew()
        m_sSubKey = m_MSubKey & "\" & m_Company & "\" & m_AppName
    End Sub

    ''' <summary>
    ''' A default of 0 maps to "0", and any other value maps to "1". Only a stored text starting
    ''' with "0" reads as False, so "0" and "05" give False, while "1", "no" and "false" give
    ''' True.
    ''' </summary>
    Public Function bGetSetting(ByVal Section As String, ByVal Key As String, Optional ByVal Default_Renamed As Short = 0) As Boolean
        Dim lDefault_Renamed As String
        Dim lCheckValue As String

        Select Case Default_Renamed
            Case 0
                lDefault_Renamed = "0"
            Case Else
                lDefault_Renamed = "1"
        End Select
        lCheckValue = GetSetting_Renamed(Section, Key, lDefault_Renamed)

        If Left(lCheckValue, 1) = "0" Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Reads an optional leading "-" or "+" followed by digits and stops at the first other
    ''' character. For example, "-12ab" gives -12, "abc" gives 0 and "-" gives 0.
    ''' </summary>
    Public Function iGetSetting(ByVal Section As String, ByVal Key As String, Optional ByVal Default_Renamed As Short = 0) As Short

        On Error GoTo EGetSetting

        ' --------------------------------------------------------------------------------------
        ' PURPOSE: Replacement for GetSetting(...) that actually converts a text value to an
        '          integer value [directly compatible with GetSetting(...) usage]
        ' INPUT : same as getsetting() function
        ' RETURN: value stored in registry or Default value
        ' --------------------------------------------------------------------------------------

        Dim lChar As Byte 'Ascii value character returned
        Dim lList As String 'Value set to GetSetting() Return
        Dim lMul As Short
        Dim lIndx As Short
        Dim lResult As Short

        'initialize
        lMul = 1

        lList = GetSetting_Renamed(Section, Key, CStr(Default_Renamed))

        '//---- loop through the string to get the decimal value
        'bug #391 windows vista issue (need to reset context data for a loop
        lResult = 0
        ' lResult is a Short. If a digit would push it past 32767, the assignment raises an
        ' overflow and jumps to EGetSetting with the digits read so far, so "40000" returns
        ' 4000. A character above code 255 overflows the Byte in the same way.
        For lIndx = 1 To Len(lList)

            'get first character
            lChar = Asc(Mid(lList, lIndx, 1))

            'parse first character for sign
            If lIndx = 1 Then

                Select Case lChar
                    'is it negative?
                    Case 45 'asci value
                        lMul = -1
                        'is it positive (for consistancy)?
                    Case 43 'asci value
                        lMul = 1
                        'is it numeric?
                    Case 48 To 57 'asci numerals
                        lResult = lResult * 10 + (lChar - 48)
                        'is it non-numeric and invalid
                    Case Else
                        Exit For
                End Select
            Else
                '//---- Number offset by 48 asci characters value
                If lChar >= 48 And lChar <= 57 Then
                    lResult = lResult * 10 + (lChar - 48)
                Else
                    Exit For
                End If
            End If
        Next

EGetSetting:

        ' This is reached both after the loop and on any error, so a partial result is still
        ' returned with its sign.
        iGetSetting = lResult * lMul

    End Function

End Class
