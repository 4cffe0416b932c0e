' Registry helpers and the names they use: the constants give the key paths and value names, and
' each registry routine turns an Integer root code into a .NET root key through
' convertWIN322NETRegistryKey, then opens or creates a subkey, reads, lists, writes or deletes,
' and closes it. The routines trap every exception inside Try blocks and report failure only
' through a False result or not at all, so callers cannot tell a missing key from an access error.
' ReformatIPAddress is a separate string helper that strips leading zeros from dotted address
' segments.
Option Explicit On

Imports Microsoft.VisualBasic
Imports Microsoft.Win32

Module modwiz


    ''' <summary>
    ''' Holds one 64-bit value as two 32-bit halves, the low half first and the high half second.
    ''' </summary>
    Private Structure FILETIME
        Public intLow As Integer
        Public intHigh As Integer
    End Structure

    Private Const delete As Integer = &H10000
    Private Const READ_CONTROL As Integer = &H20000
    Private Const REG_OPTION_NON_VOLATILE As Short = 0
    Private Const ERROR_NO_MORE_ITEMS As Short = 259
    Private Const ERROR_SUCCESS As Short = 0
    Private Const SYNCHRONIZE As Integer = &H100000
    Private Const STANDARD_RIGHTS_READ As Integer = &H20000
    Private Const KEY_QUERY_VALUE As Short = &H1S
    Private Const KEY_ENUMERATE_SUB_KEYS As Short = &H8S
    Private Const KEY_NOTIFY As Short = &H10S
    Private Const KEY_ALL_ACCESS As Short = &H3FS
    Private Const STANDARD_RIGHTS_ALL As Integer = &H1F0000
    ''' <summary>
    ''' Worked value: &amp;H20000 Or &amp;H1 Or &amp;H8 Or &amp;H10 gives &amp;H20019, and masking
    ''' out SYNCHRONIZE (&amp;H100000) leaves it at &amp;H20019, since that bit was never set.
    ''' </summary>
    Private Const KEY_READ As Integer = (STANDARD_RIGHTS_READ Or KEY_QUERY_VALUE Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY) And (Not SYNCHRONIZE)
    Private Const STANDARD_RIGHTS_WRITE As Integer = &H20000
    Private Const KEY_SET_VALUE As Short = &H2S
    Private Const KEY_CREATE_SUB_KEY As Short = &H4S
    ''' <summary>
    ''' Worked value: &amp;H20000 Or &amp;H2 Or &amp;H4 gives &amp;H20006, and the SYNCHRONIZE mask
    ''' does not change it.
    ''' </summary>
    Private Const KEY_WRITE As Integer = (STANDARD_RIGHTS_WRITE Or KEY_SET_VALUE Or KEY_CREATE_SUB_KEY) And (Not SYNCHRONIZE)

    Public Const POPUPCONFIG_SUBKEY As String = "4902"


    Public Const TELEPHONY_LOCATIONS_KEY As String = "CurrentVersion\Telephony\Locations"
    Public Const CURRENTID_KEY As String = "CurrentID"

    Public Const TSP_PROVIDER_KEY As String = "Software\Lormevan\TSpi_CSTA\Provider"
    Public Const TSP_PREFERREDEDNsKEY As String = "Software\Lormevan\TSpi_CSTA\PreferredEDNs"

    Public Const PHONEMODE_KEY As String = "Software\Lormevan\4902\AOCPhone\Settings"
    Public Const TEAM_PHONEMODE_KEY As String = "Software\Lormevan\4902\Profil\Team"
    Public Const OPERATOR_PHONEMODE_KEY As String = "Software\Lormevan\4902\Profil\Operator"
    Public Const PROFIL_KEYS As String = "Software\Lormevan\4902\Install"

    Public Const LDAP_KEY As String = "Software\Lormevan\4902\popup\ldap"

    Public Const POPUP_KEY As String = "Software\Lormevan\4902\popup"


    Public Const AOCDIAL_KEY As String = "4902\AOCDial"

    Public Const TSPCSTA_KEY As String = "TSpi_CSTA"
    Public Const KEY_4902 As String = "4902"
    Public Const DRARIFEN_KEZ As String = "4902\DrariFen"

    Public Const PREFERREDEDNs_KEY As String = "TSpi_CSTA\PreferredEDNs"


    Public Const PHONECONFIG_SUBKEY As String = "4902\AOCPhone"
    Public Const UASIG_KEY As String = "Lormevan UASig"
    Public Const UASIG_GLOBAL_SUBKEY As String = "Global"
    Public Const UASIG_MACADDR As String = "MAC Address"



    Public Const EASY_SWITCHING_KEY As String = "Software\Lormevan\4902\AOCPhone\EasySwitching"
    Public Const SWITCHING_KEY As String = "EasySwitching"

    Public Const INSTALL_KEY As String = "Install"
    Public Const PROVIDER_KEY As String = "Provider"

    Public Const SETTINGS_KEY As String = "Settings"
    Public Const AOCDIAL_PREF_KEY As String = "Preference"

    Public Const CONFIG_PIMSERVERSETTINGS_KEY As String = "4902\PIMserver"
    Public Const CONFIG_PIMSERVER_SECTION As String = "Settings"
    Public Const CONFIG_PIMSERVERNAME_KEY As String = "PIMserverName"
    Public Const CONFIG_USECENTRALLOG_KEY As String = "UseCentrallog"

    Public Const LDAP_SERVER_KEY As String = "server"
    Public Const LDAP_BASE_KEY As String = "base"
    Public Const LDAP_PORT_KEY As String = "port"
    Public Const LDAP_LOGIN_KEY As String = "user"
    Public Const LDAP_PASSWORD_KEY As String = "passwd"
    Public Const LDAP_SHOW_PATH_KEY As String = "ShowCommandPath"
    Public Const LDAP_SHOW_APPLICATION_KEY As String = "ShowCommandApplication"

    Public Const POPUP_ADVDIALBYNAME_KEY As String = "advDialbyName"

    Public Const IP_MODE_KEY As String = "IPKey"

    'W-Ccompliant programm attendant key
    Public Const ISWIZCONFIGURED As String = "IsWizConfigured"
    Public Const EXTHANDSET As String = "ExtHandsetvisible"
    Public Const CALLCONTROL As String = "CCC"

    Public Const COMPANY_NAME As String = "company"

    Public Const AOCDIAL_PREF_LINE As String = "Preferred Line"
    Public Const AOCDIAL_PREF_PROVIDER_ID As String = "Permanent ProviderID"

    Public Const IPLANADD_SAVE As String = "IpAddress"
    Public Const CSTAIPADD_SAVE As String = "SwitchName"
    Public Const IPLAN_IPADDRESS As String = "IpAddress"


    Public Const IP_EDN As String = "EdnIP"
    Public Const PHISICAL_EDN As String = "EdnSet"

    Public Const AUTODEC_IPLAN As String = "IPLANAutodetect"
    Public Const PHONE_MODE As String = "PhoneMode"
    Public Const USE_FOR_DEVSPECIFIC As String = "DevSpecUse"
    Public Const CCC_TAPI21 As String = "ThirdRSPI"
    Public Const CCC_DIRECT_SPI_CONNECT As String = "ThirdCSTALAN"


    Public Const ERROR_PBX_NOT_RESPOND As Short = 157 ' No connection

    Public Const ERROR_IPLAN_MULTICAST_NOT_FOUND As Short = 144
    Public Const ERROR_IPLAN_NOT_FOUND As Short = 145
    Public Const ERROR_CONNECTION_FAILED As Short = 146
    Public Const ERROR_INTERNAL_FAILED As Short = 147
    Public Const ERROR_TSCIP_ALREADY_INITIALIZED As Short = 148
    Public Const ERROR_NO_LICENSE As Short = 149

    Public Const ERR_NET_DOWN As Short = 17
    Public Const ERR_MEDIA_NO_DRIVER As Short = 6
    Public Const ERR_MEDIA_NO_MEM As Short = 7
    Public Const ERR_MEDIA_HALF_DUPLEX_DRIVER As Short = 11

    Public Const WM_USER As Integer = 1024
    ''' <summary>
    ''' 1024 + 80 gives 1104, stored as Decimal rather than Integer.
    ''' </summary>
    Public Const WM_ANOTHERINSTANCE As Decimal = WM_USER + 80


    ''' <summary>
    ''' Appends the names of the direct children of SubKey to col, which is not cleared first, so
    ''' names add to any items already present. The name "RTYUE" is always skipped. strIPEDN and
    ''' strEDNEx are skipped only when strIPEDN is not blank, so strEDNEx has no effect on its own.
    ''' Returns True when the key has at least one child before filtering. Example: children
    ''' {"RTYUE","1234"} with strIPEDN "1234" adds nothing but still returns True. A missing key or
    ''' any exception returns False.
    ''' </summary>
    Function GetSubKeys(ByRef hKey As Integer, ByRef SubKey As String, ByRef col As Collection, ByRef strIPEDN As String, Optional ByRef strEDNEx As String = "") As Boolean
        ' input parameters hKey: predefined key where to search sub keys
        ' SubKey: predefined SubKey absolute path
        ' returns a collection of SubKeys
        ' strEDNEx: sub key to exclude from the sub key collection (default "")


        Dim RetError As Short        ' pass non critical and warning errors through GetSubKeys func
        Dim IpEdn_condition As Boolean

        ' Trim makes a whitespace-only strIPEDN count as blank, but the comparisons below use the
        ' untrimmed value.
        If Len(Trim(strIPEDN)) > 0 Then
            ' Only check the IP key
            IpEdn_condition = True
        Else
            ' Check edn ip and other
            IpEdn_condition = False
        End If

        RetError = ERROR_SUCCESS
        GetSubKeys = False

        Dim rKey As RegistryKey

        Dim pK As RegistryKey = Nothing
        ' An unknown root code leaves pK as Nothing, so OpenSubKey throws inside the Try and the
        ' function returns False.
        convertWIN322NETRegistryKey(hKey, pK)

        rKey = Nothing
        Try
            rKey = pK.OpenSubKey(SubKey, False)
            If Not (rKey Is Nothing) Then
                Dim subkeys As String() = rKey.GetSubKeyNames
                Dim s As String

                For Each s In subkeys
                    If IpEdn_condition = True Then
                        If s <> "RTYUE" And s <> strIPEDN And s <> strEDNEx Then
                            col.Add(s)
                        End If
                    Else
                        If s <> "RTYUE" Then
                            col.Add(s)
                        End If
                    End If
                Next s

                ' The result uses the raw child count, not how many names were actually added to
                ' col.
                If subkeys.Length = 0 Then
                    GetSubKeys = False
                Else

                    GetSubKeys = True
                End If
                rKey.Close()
            End If
        Catch ex As Exception
            If Not (rKey Is Nothing) Then
                rKey.Close()
            End If

            Exit Function
        End Try

    End Function
    ''' <summary>
    ''' Works like GetSubKeys, but no name is skipped unless strIPEDN is not blank, and then only
    ''' that exact name is skipped. There is no exclusion of "RTYUE" and no second excluded name.
    ''' The result keeps its default False on a missing key or an exception.
    ''' </summary>
    Function GetFullSubKeys(ByRef hKey As Integer, ByRef SubKey As String, ByRef col As Collection, ByRef strIPEDN As String) As Boolean
        ' input parameters hKey: predefined key where to search sub keys
        ' SubKey: predefined SubKey absolute path
        ' returns a collection of SubKeys



        Dim RetError As Short        ' pass non critical and warning errors through GetSubKeys func
        Dim WasError As Boolean
        Dim IpEdn_condition As Boolean

        If Len(Trim(strIPEDN)) > 0 Then
            ' Only check the IP key
            IpEdn_condition = True
        Else
            ' Check edn ip and other
            IpEdn_condition = False
        End If

        RetError = ERROR_SUCCESS
        WasError = False



        Dim rKey As RegistryKey
        Dim pK As RegistryKey = Nothing
        convertWIN322NETRegistryKey(hKey, pK)

        rKey = Nothing
        Try
            rKey = pK.OpenSubKey(SubKey, False)
            If Not (rKey Is Nothing) Then
                Dim subkeys As String() = rKey.GetSubKeyNames
                Dim s As String

                For Each s In subkeys
                    If IpEdn_condition = True Then
                        If s <> strIPEDN Then
                            col.Add(s)
                        End If
                    Else
                        col.Add(s)
                    End If
                Next s

                If subkeys.Length = 0 Then
                    GetFullSubKeys = False
                Else
                    GetFullSubKeys = True
                End If
                rKey.Close()
            End If
        Catch ex As Exception
            If Not (rKey Is Nothing) Then
                rKey.Close()
            End If

            Exit Function
        End Try

    End Function


    ''' <summary>
    ''' For each name in col, deletes sSubKeyRef\name. sSubKeyRef is opened writable only to confirm
    ''' that it exists; the delete itself goes through the root key with the full path. DeleteSubKey
    ''' throws when the target has children or is absent. Each item has its own Try, so a failure
    ''' skips only that item and the loop continues, with no result reported.
    ''' </summary>
    Sub RegDeleteAllOldKey(ByRef lPredefinedKey As Integer, ByRef sSubKeyRef As String, ByRef col As Collection)
        ' Delete all keys of the collection contained in the given key

        Dim sSubKey As String
        Dim i As Short


        Dim rKey As RegistryKey
        Dim pK As RegistryKey = Nothing
        rKey = Nothing
        convertWIN322NETRegistryKey(lPredefinedKey, pK)


        ' Collection indexes start at 1, so an empty collection deletes nothing. The Short counter
        ' limits the loop to 32767 items.
        For i = 1 To col.Count
            sSubKey = sSubKeyRef & "\" & col.Item(i)

            Try
                rKey = pK.OpenSubKey(sSubKeyRef, True)
                If Not (rKey Is Nothing) Then
                    pK.DeleteSubKey(sSubKey)
                    rKey.Close()
                End If
            Catch ex As Exception
                If Not (rKey Is Nothing) Then
                    rKey.Close()
                End If

            End Try
        Next i

    End Sub

    ''' <summary>
    ''' Returns True only when sSubKeyRef opens writable and DeleteValue succeeds. The DeleteValue
    ''' overload used throws for an absent value, so a missing value, a missing key and a denied
    ''' write all return False.
    ''' </summary>
    Function RegDeleteOldValue(ByRef lPredefinedKey As Integer, ByRef sSubKeyRef As String, ValueTodelete As String) As Boolean
        ' Delete an unused value contained in a key
        '
        ' Parameters:
        '   lPredefinedKey - One of CST_HKEY_* constants defined in CRegSettings.
        '   sSubKeyRef - Path of (sub)key we're looking for.
        '
        ' SAMPLE:
        '   RegDeleteOldValue(CRegSettings.CST_HKEY_LOCAL_MACHINE, "Software\Lormevan\4902\Connections", "OldAddress")

        RegDeleteOldValue = False

        Dim rKey As RegistryKey
        Dim pK As RegistryKey = Nothing
        convertWIN322NETRegistryKey(lPredefinedKey, pK)
        rKey = Nothing


        Try
            rKey = pK.OpenSubKey(sSubKeyRef, True)
            If Not (rKey Is Nothing) Then
                rKey.DeleteValue(ValueTodelete)
                RegDeleteOldValue = True
                rKey.Close()
            End If
        Catch ex As Exception
            RegDeleteOldValue = False
            If Not (rKey Is Nothing) Then
                rKey.Close()
            End If

        End Try

    End Function

    ''' <summary>
    ''' StrednTodelete is relative to sSubKeyRef. DeleteSubKeyTree removes that child with all its
    ''' descendants and throws if the child is absent, which gives False here.
    ''' </summary>
    Function RegDeleteOldKey(ByRef lPredefinedKey As Integer, ByRef sSubKeyRef As String, ByRef StrednTodelete As String) As Boolean
        ' Delete an unused key contained in Enter::Connection key

        RegDeleteOldKey = False

        Dim rKey As RegistryKey
        Dim pK As RegistryKey = Nothing
        convertWIN322NETRegistryKey(lPredefinedKey, pK)
        rKey = Nothing


        Try
            rKey = pK.OpenSubKey(sSubKeyRef, True)
            If Not (rKey Is Nothing) Then
                rKey.DeleteSubKeyTree(StrednTodelete)
                RegDeleteOldKey = True
                rKey.Close()
            End If
        Catch ex As Exception
            RegDeleteOldKey = False
            If Not (rKey Is Nothing) Then
                rKey.Close()
            End If

        End Try

    End Function

    ''' <summary>
    ''' With sSubKey empty the result reports whether the key opens for reading. With sSubKey given,
    ''' the result becomes whether that value exists and converts to String.
    ''' </summary>
    Function IsKeyExist(ByRef lPredefinedKey As Integer, ByRef sSubKeyRef As String, Optional ByRef sSubKey As String = "") As Boolean
        ' Checks if (sub)key exists in registry
        '
        ' Parameters:
        '   lPredefinedKey - One of CST_HKEY_* constants defined in CRegSettings.
        '   sSubKeyRef - Path of (sub)key we're looking for.
        '   sSubKey - Name of a value we're looking for in that key.
        '
        ' SAMPLE:
        '   IsKeyExist(CRegSettings.CST_HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCDial")


        Dim retOK As Boolean
        Dim strValueReturned As String
        retOK = False

        Dim rKey As RegistryKey
        Dim pK As RegistryKey = Nothing
        rKey = Nothing
        convertWIN322NETRegistryKey(lPredefinedKey, pK)
        Try
            rKey = pK.OpenSubKey(sSubKeyRef, False)
            If Not (rKey Is Nothing) Then
                retOK = True 'key exist
            End If

            ' The IsNot check keeps the value lookup from running on a missing key; And evaluates
            ' both sides, but both are safe here.
            If Len(sSubKey) <> 0 _
            And rKey IsNot Nothing Then

                ' If this conversion throws, the exception skips the next line and retOK keeps the
                ' True set for the key.
                strValueReturned = CType(rKey.GetValue(sSubKey), String)
                retOK = Not (strValueReturned Is Nothing) 'value exist
            End If

            ' For a missing key rKey is Nothing, so this throws and the empty Catch absorbs it;
            ' retOK is still False at that point.
            rKey.Close()


        Catch ex As Exception

        End Try

        IsKeyExist = retOK
    End Function


    ''' <summary>
    ''' Maps a CST_HKEY code to the matching .NET root key. Callers pass an Integer, which is
    ''' converted to the enum on entry. Any other code yields Nothing, and each caller then fails
    ''' inside its own Try.
    ''' </summary>
    Private Sub convertWIN322NETRegistryKey(ByVal HKey As CRegSettings.CST_HKEY, ByRef rKey As RegistryKey)
        Select Case HKey
            Case CRegSettings.CST_HKEY.HKEY_CLASSES_ROOT
                rKey = Registry.ClassesRoot
                Exit Select
            Case CRegSettings.CST_HKEY.HKEY_CURRENT_USER
                rKey = Registry.CurrentUser
                Exit Select
            Case CRegSettings.CST_HKEY.HKEY_LOCAL_MACHINE
                rKey = Registry.LocalMachine
                Exit Select
            Case CRegSettings.CST_HKEY.HKEY_USERS
                rKey = Registry.Users
                Exit Select
            Case CRegSettings.CST_HKEY.HKEY_PERFORMANCE_DATA
                rKey = Registry.PerformanceData
                Exit Select
            Case CRegSettings.CST_HKEY.HKEY_CURRENT_CONFIG
                rKey = Registry.CurrentConfig
                Exit Select
            Case CRegSettings.CST_HKEY.HKEY_DYN_DATA
                rKey = Registry.DynData
                Exit Select
            Case Else
                rKey = Nothing
        End Select
    End Sub
    ''' <summary>
    ''' CreateSubKey opens the whole path, creating any missing levels, so the value is written even
    ''' when sNewKeyName did not exist yet. strValue is stored as a string value. Failures are
    ''' swallowed and the caller gets no signal.
    ''' </summary>
    Sub SetRegValue(ByRef lPredefinedKey As Integer, ByRef sNewKeyName As String, strValueName As String, strValue As String)

        Dim rKey As RegistryKey
        Dim pK As RegistryKey = Nothing
        rKey = Nothing
        convertWIN322NETRegistryKey(lPredefinedKey, pK)
        Try
            rKey = pK.CreateSubKey(sNewKeyName)
            If Not (rKey Is Nothing) Then
                rKey.SetValue(strValueName, strValue)
                rKey.Close()
            End If
        Catch ex As Exception
            If Not (rKey Is Nothing) Then
                rKey.Close()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Creates every missing level of sNewKeyName and leaves existing keys untouched. Failures are
    ''' swallowed, and in that case the root key pK is closed rather than rKey.
    ''' </summary>
    Sub CreateNewKey(ByRef lPredefinedKey As Integer, ByRef sNewKeyName As String)

        Dim rKey As RegistryKey
        Dim pK As RegistryKey = Nothing
        rKey = Nothing

        convertWIN322NETRegistryKey(lPredefinedKey, pK)
        Try
            rKey = pK.CreateSubKey(sNewKeyName)
            rKey.Close()
        Catch ex As Exception
            If Not (pK Is Nothing) Then
                pK.Close()
            End If

        End Try
    End Sub


    Function ReformatIPAddress(ByVal sData As String) As String
        'This procedure will evaluate the sunmitted string verifying if it is an ip address.If the segment of ip address
        ' has any leading zero or zeros then the procedure will drop these zeros.

        Dim sTmpIP As String
        Dim sIPSegs() As String
        Dim sSegVal As String
        Dim i As String
        i = ""
        sTmpIP = sData

        sIPSegs = sTmpIP.Split("."c)




        For Each sSegVal In sIPSegs
            Try
                ' Used only as a numeric test. Segments it rejects, such as letters or an empty
                ' segment, go to the Catch and are appended unchanged.
                Convert.ToDecimal(sSegVal)
                sSegVal = sSegVal.TrimStart(CChar("0"))
                ' A segment made only of zeros, such as "000", trims to empty and is restored to a
                ' single "0".
                If sSegVal = "" Then sSegVal = "0"
                i = i + sSegVal + "."

            Catch
                i = i + sSegVal + "."
            End Try
        Next

        ' TrimEnd removes every trailing dot, not just the one added last. Example: "1.2." splits
        ' into "1","2","", builds "1.2..", and returns "1.2".
        sTmpIP = i.TrimEnd(CChar("."))


        ReformatIPAddress = sTmpIP


    End Function
End Module
