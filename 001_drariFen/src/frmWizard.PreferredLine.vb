' Registry-backed helpers for the wizard form: they work out which phone line the user is set up
' on, build the summary text shown in a label, and maintain the list of preferred line numbers
' kept under the PreferredEDNs key along with the provider's EdnIP value. All registry access goes
' through oRegObj or helper routines, and several reads check the current-user hive before the
' local-machine hive. bAdminMode decides whether preferred-number entries and the provider value
' are written under the local-machine hive, gated by IsUserAdmin in several places, or under the
' current-user hive. TransitOldToNewIPEDN moves older settings into this layout, and
' UpdatePreferredEDNKeys trims the list to a new number plus the last one used before calling
' AddPreferredEDNKey, with UpdateProviderIPEDN keeping EdnIP in step. A Preferred Line value may
' carry a ten-character phone prefix and a " -" suffix, which getNumberFromPreferredLine strips
' before the number is compared with subkey names.
Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form

#Region "Constants declarations"
#End Region

#Region "Variable declarations"

#End Region

    ' Returns the name of the phone set the user speaks on
    Private Function GetPreferredLine() As String

        ' bIpKey_HKCU and bIpKey_HKLM record which hive supplied the stored Preferred Line, and
        ' that same hive is the one searched for a matching number; bIpKeyFound marks that the
        ' match carries an IPKey value.
        Dim bIpKeyFound As Boolean
        Dim bIpKey_HKCU As Boolean
        Dim bIpKey_HKLM As Boolean
        Dim colKeys As New Collection
        Dim nCounter As Short
        Dim sFoundValue As String
        Dim sIPKeyValue As String
        Dim hKEY As Integer
        Dim sKey As String
        Dim sValue As String
        Dim skey2check As String

        ' A number already held in mvarPhoneSetNumber wins outright; the registry is only
        ' consulted when it is empty or spaces only.
        If Len(Trim(mvarPhoneSetNumber)) <> 0 Then
            GetPreferredLine = mvarPhoneSetNumber
            Exit Function
        End If

        bIpKey_HKCU = False
        bIpKey_HKLM = False
        bIpKeyFound = False

        ' Check previous value of Preferred Line stored in registry
        sFoundValue = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Preference", "Preferred Line", "")
        ' The current-user value is read first and the local-machine value is used only when that
        ' is empty, so at most one of the two flags ends up True.
        If Len(sFoundValue) = 0 Then
            sFoundValue = oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "4902\AOCDial", "Preference", "Preferred Line", "")
            If Len(sFoundValue) <> 0 Then bIpKey_HKLM = True
        Else
            bIpKey_HKCU = True
        End If

        If (bIpKey_HKCU Or bIpKey_HKLM) Then
            ' The stored value is reduced to the bare number, for example the phone prefix
            ' followed by "4321 - Desk" becomes "4321", so it can be compared with subkey names.
            sFoundValue = getNumberFromPreferredLine(sFoundValue)

            If bIpKey_HKCU Then
                hKEY = HKEY_CURRENT_USER
                skey2check = "Software\Lormevan\TSpi_CSTA\PreferredEDNs"
                ' The Boolean result of GetSubKeys is ignored; whether anything was found is
                ' decided by colKeys.Count below.
                If GetSubKeys(hKEY, skey2check, colKeys, "", "") Then
                End If
            Else
                hKEY = HKEY_LOCAL_MACHINE
                skey2check = "Software\Lormevan\TSpi_CSTA\PreferredEDNs"
                If GetSubKeys(hKEY, skey2check, colKeys, "", "") Then
                End If
            End If

            ' The search stops at the first subkey whose name equals the number; if none matches,
            ' bIpKeyFound stays False.
            If colKeys.Count > 0 Then
                For nCounter = 1 To colKeys.Count
                    sKey = colKeys.Item(nCounter)
                    If sKey = sFoundValue Then
                        If (bIpKey_HKCU) Then
                            sIPKeyValue = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "TSpi_CSTA\PreferredEDNs", sKey, "IPKey", "")
                        Else
                            sIPKeyValue = oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "TSpi_CSTA\PreferredEDNs", sKey, "IPKey", "")
                        End If
                        ' Any IPKey value that is not blank counts as set, whatever its content.
                        If Len(Trim$(sIPKeyValue)) > 0 Then bIpKeyFound = True
                        Exit For
                    End If
                Next
            End If

            ' A match without IPKey, or no match at all, returns the stripped number; a match
            ' flagged with IPKey returns the EdnSet value from GetPreviousPhoneNumber instead, as
            ' does the case where neither hive stores a Preferred Line.
            If bIpKeyFound = False Then
                GetPreferredLine = sFoundValue
            Else
                GetPreferredLine = GetPreviousPhoneNumber()
            End If
        Else
            GetPreferredLine = GetPreviousPhoneNumber()
        End If

    End Function

    Private Function getNumberFromPreferredLine(ByRef sPreferredLine As String) As String
        Dim nTmp As Short
        ' The line is returned unchanged unless its first ten characters equal LORMEVAN_PHONE_ID.
        ' ByRef: the caller's variable is rewritten as well as returned.
        If Strings.Left(sPreferredLine, 10) = LORMEVAN_PHONE_ID Then
            nTmp = Len(sPreferredLine)
            ' Everything after the ten-character prefix is kept; nTmp - 10 is the length of that
            ' remainder.
            sPreferredLine = Strings.Right(sPreferredLine, nTmp - 10)
            ' Example: with the prefix followed by "4321 - Desk", the remainder is "4321 - Desk",
            ' InStr finds " -" at position 5 and Left keeps the first 4 characters, giving "4321";
            ' without " -" the whole remainder is kept.
            nTmp = InStr(1, sPreferredLine, " -")
            If nTmp > 0 Then
                sPreferredLine = Strings.Left(sPreferredLine, nTmp - 1)
            End If
        End If
        getNumberFromPreferredLine = sPreferredLine
    End Function

    ' Returns true if the user is connected under IP, else false
    Private Function IsAnIPPhone() As Boolean

        Dim nPos As Integer
        Dim sEdnIP As String
        Dim sLine As String
        Dim bReturn As Boolean

        bReturn = False

        sEdnIP = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\DrariFen", "Settings", "EdnIP", "")
        ' Only a non-blank EdnIP under the application's Settings is considered; the result is
        ' True only when that text appears somewhere inside the stored Preferred Line.
        If Len(Trim(sEdnIP)) > 0 Then

            sLine = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Preference", "Preferred Line", "")
            If Len(Trim(sLine)) > 0 Then
                ' InStr is a plain substring test, so an EdnIP of "12" also matches a line holding
                ' "5123".
                nPos = InStr(sLine, sEdnIP)
                If nPos > 0 Then bReturn = True
            End If
        End If

        IsAnIPPhone = bReturn
    End Function

    ' Returns the key EdnSet stored into registry during the last reconfiguration
    Private Function GetPreviousPhoneNumber() As String

        ' Returns the first non-empty EdnSet found, current-user hive before local-machine hive,
        ' or an empty string when neither has one.
        GetPreviousPhoneNumber = GetSettingFromRegCUFirst("4902\DrariFen", "Settings", "EdnSet", "")

    End Function

    ' Returns the key EdnIP stored into registry during the last reconfiguration
    Private Function GetPreviousIPPhoneNumber() As String

        ' Same current-user-first lookup as GetPreviousPhoneNumber, applied to the EdnIP value.
        GetPreviousIPPhoneNumber = GetSettingFromRegCUFirst("4902\DrariFen", "Settings", "EdnIP", "")

    End Function

    ' Update the labelview content with the new data
    Private Sub SetLabel(ByRef lb As System.Windows.Forms.Label, Optional ByVal bIntro As Boolean = True)
        Dim nProfile As Short
        Dim sAdresseIP1 As String = String.Empty
        Dim sAdresseIP2 As String = String.Empty
        Dim sAdresseIPvb As String = String.Empty
        Dim sEntreprisePhone As String = String.Empty
        Dim sProfilPhone As String = String.Empty
        Dim sAreaCodePhone As String = String.Empty
        Dim sCountryPhone As String = String.Empty
        Dim sExternalAccess As String = String.Empty
        Dim sLongDistance As String = String.Empty
        Dim sPbxPrefixe As String = String.Empty
        Dim sLine As String = String.Empty
        Dim sTmp As String = String.Empty
        Dim nTmp As Short
        Dim sDspHead As String = String.Empty
        Dim sDspIsdn As String = String.Empty
        Dim sDspLocalAccess As String = String.Empty
        Dim sDspInter As String = String.Empty
        Dim sDspLong As String = String.Empty
        Dim sDspAclp As String = String.Empty
        Dim sDspModel As String = String.Empty
        Dim PIMphonyType As Integer
        Dim CsTA_Lan_Add As String = String.Empty
        Dim CsTA_Wan_Add As String = String.Empty

        ' sDspIsdn is the separator text placed between each caption and its value on every line
        ' of the label.
        sDspIsdn = mvarPhoneResObj.GetString("#05537#:") & " "
        sLine = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "PhoneMode", "")

        ' mvarProfile selects which profile option's caption is shown; any value outside 0 to 3
        ' leaves the profile value blank.
        If mvarProfile >= 0 Then
            Select Case CStr(mvarProfile)
                Case CStr(0)
                    sEntreprisePhone = _OptionProfile_0.Text
                Case CStr(1)
                    sEntreprisePhone = _OptionProfile_1.Text
                Case CStr(2)
                    sEntreprisePhone = _OptionProfile_2.Text
                Case CStr(3)
                    sEntreprisePhone = _OptionProfile_3.Text
            End Select
        End If

        ' Address lines are built only when mvarCCC is "ThirdCSTALAN", the same value GetCCC
        ' returns when the Install key has no CCC.
        If mvarCCC = "ThirdCSTALAN" Then
            ' With bIntro True the addresses come from saved registry settings; otherwise they
            ' come from strIPAddress and mvarIPLANAdd held by the form.
            If bIntro = True Then
                CsTA_Lan_Add = Trim(oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "EasySwitching", "LAN_IP", ""))
                ' An empty EasySwitching LAN_IP falls back to the Settings CSIpAddress value.
                If CsTA_Lan_Add.Length = 0 Then
                    CsTA_Lan_Add = Trim(oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "CSIpAddress", ""))
                End If
                ' Embedded null characters are removed so they don't end up in the label text.
                CsTA_Lan_Add = Replace(CsTA_Lan_Add, Chr(0), "")
                CsTA_Wan_Add = Trim(oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "EasySwitching", "WAN_IP", ""))
                CsTA_Wan_Add = Replace(CsTA_Wan_Add, Chr(0), "")
                ' Val yields 0 for a missing or non-numeric value, so only a stored type of 1
                ' shows the VoIP board address.
                PIMphonyType = CInt(Val(oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "CSUserPIMphonyType", "")))
                If PIMphonyType = 1 Then
                    sAdresseIPvb = Me.GetSettingFromRegCUFirst("TSpi_CSTA", "Provider", "IpAddress", "")
                    sAdresseIPvb = Replace(sAdresseIPvb, Chr(0), "")
                End If
            Else
                CsTA_Lan_Add = strIPAddress(LAN)
                CsTA_Wan_Add = strIPAddress(WAN)
                ' In this branch the VoIP board address is shown only when mvarbIsPhoneSet is
                ' False.
                If mvarbIsPhoneSet = False Then
                    sAdresseIPvb = mvarIPLANAdd
                End If
            End If

            CsTA_Lan_Add = Trim(CsTA_Lan_Add)
            ' Each optional line stays an empty string when its value is blank, so it simply drops
            ' out of the final concatenation.
            If CsTA_Lan_Add <> "" Then
                sAdresseIP1 = "  " & mvarResObj.GetString("#01029#PBX") & " (LAN)" & sDspIsdn & CsTA_Lan_Add & vbNewLine
            End If
            CsTA_Wan_Add = Trim(CsTA_Wan_Add)
            If CsTA_Wan_Add <> "" Then
                sAdresseIP2 = "  " & mvarResObj.GetString("#01029#PBX") & " (WAN)" & sDspIsdn & CsTA_Wan_Add & vbNewLine
            End If
            sAdresseIPvb = Trim(sAdresseIPvb)
            If sAdresseIPvb <> "" Then
                sAdresseIPvb = "  " & mvarResObj.GetString("#01027#VoIP board") & sDspIsdn & sAdresseIPvb & vbNewLine
            End If
        End If

        sProfilPhone = "  " & mvarResObj.GetString("#01026#Your phone number") & sDspIsdn & mvarPhoneSetNumber & vbNewLine
        '
        ' If TAPI are not used Txt information will not appear
        '
        If GetTAPIRules() = 0 Then
            sAreaCodePhone = "  " & mvarResObj.GetString("#01050#Area Code") & sDspIsdn & mvarAreaCode & vbNewLine
            sCountryPhone = "  " & mvarResObj.GetString("#01051#Country") & sDspIsdn & mvarCountry & vbNewLine
            sExternalAccess = "  " & mvarResObj.GetString("#01052#Local Access Code") & sDspIsdn & mvarOutsideAccess & vbNewLine
            sLongDistance = "  " & mvarResObj.GetString("#01053#Long Distance Access Code") & sDspIsdn & mvarLongDistanceAccess & vbNewLine
            If Len(Trim(mvarOutsidePbxPrefixe)) <> 0 Then
                ' No trailing newline here because this piece is always last in the label text.
                sPbxPrefixe = "  " & mvarResObj.GetString("#01057#PBX Prefixe") & sDspIsdn & mvarOutsidePbxPrefixe
            End If
        End If
        sEntreprisePhone = "  " & LTrim(mvarResObj.GetString("#01023#Profile")) & sDspIsdn & sEntreprisePhone & vbNewLine

        ' The header line is built from the short product name, version and build read from the
        ' local-machine Install key.
        sDspHead = "  " & oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "4902", "Install", "4902ShortName", "") & " " & oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "4902", "Install", "Version", "") & " Build " & oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "4902", "Install", "Build", "") & vbNewLine
        With lb
            ' Resulting order: header, PBX LAN, PBX WAN, VoIP board, phone number, profile, then
            ' the TAPI-dependent lines.
            .Text = sDspHead & sAdresseIP1 & sAdresseIP2 & sAdresseIPvb & sProfilPhone & sEntreprisePhone & sAreaCodePhone & sCountryPhone & sExternalAccess & sLongDistance & sPbxPrefixe
        End With
    End Sub

    ' Returns CCC stored into registry
    Public Function GetCCC() As String
        GetCCC = oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "4902", "Install", "CCC", "")
        ' An empty CCC in the local-machine Install key is treated as "ThirdCSTALAN".
        If GetCCC.Length = 0 Then GetCCC = "ThirdCSTALAN"
    End Function

    ' Get specified setting value from the registry
    Private Function GetSettingFromRegCUFirst(ByRef AppName As String, ByRef Section As String, ByRef skey As String, ByRef defaultvalue As String) As String

        Dim sSettingsValue As String

        ' A result counts as found by length alone, so a value of spaces stops the search; the
        ' calls in this document all pass an empty default.
        sSettingsValue = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, AppName, Section, skey, defaultvalue)
        If Len(sSettingsValue) > 0 Then
            GetSettingFromRegCUFirst = sSettingsValue
        Else
            sSettingsValue = oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, AppName, Section, skey, defaultvalue)
            If Len(sSettingsValue) > 0 Then
                GetSettingFromRegCUFirst = sSettingsValue
            Else
                GetSettingFromRegCUFirst = ""
            End If
        End If
    End Function

    ' Get specified setting value from the registry
    Private Function GetSettingFromRegLMFirst(ByRef AppName As String, ByRef Section As String, ByRef skey As String, ByRef defaultvalue As String) As String

        Dim sSettingsValue As String

        ' Mirror of GetSettingFromRegCUFirst with the hive order reversed: local-machine first,
        ' then current-user, otherwise an empty string.
        sSettingsValue = oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, AppName, Section, skey, defaultvalue)
        If Len(sSettingsValue) > 0 Then
            GetSettingFromRegLMFirst = sSettingsValue
        Else
            sSettingsValue = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, AppName, Section, skey, defaultvalue)
            If Len(sSettingsValue) > 0 Then
                GetSettingFromRegLMFirst = sSettingsValue
            Else
                GetSettingFromRegLMFirst = ""
            End If
        End If
    End Function


    ''' <summary>
    ''' Moves older settings into the PreferredEDNs layout in three independent stages: flag the
    ''' provider's IP number, seed the user's preferred list from the old Preferred Line and the
    ''' machine list, and copy the provider EdnIP into the user hive.
    ''' </summary>
    Private Sub TransitOldToNewIPEDN()
        Dim nCounter As Short
        Dim sLine As String
        Dim colKeys As New Collection
        Dim sCurEDN As String
        Dim sSavedEDN As String
        Dim sPath As String
        Dim sValue As String
        Dim hKey As Long
        Dim subkey As String
        Dim sIPKeyValue As String
        Dim sUserEDN As String

        ' Get the previous IP Edn stored into provider registry entries
        sCurEDN = oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "TSpi_CSTA", "Provider", "EdnIP", "")


        ' Stage one runs only when the local-machine provider holds a non-blank EdnIP.
        If Len(Trim(sCurEDN)) > 0 Then
            ' If the previous IP EDN exists only delete the IPKEY value which is old
            ' HKLM\Software\Lormevan\TSpi_CSTA\Provider IPKey=dword:00000000
            RegDeleteOldValue(HKEY_LOCAL_MACHINE, REG_KEY_IP_PROVIDER, "IPKey")

            ' Add Preferred IP Edn keys with "IpKey"
            ' HKCU Or HKLM\Software\Lormevan\TSpi_CSTA\PreferredEDNs\<ip_phone_number>
            subkey = "Software\Lormevan\TSpi_CSTA\PreferredEDNs\" & sCurEDN

            If bAdminMode = True Then
                ' IPKey is set only on a subkey that already exists, since nothing is created
                ' here; in admin mode IsUserAdmin must also succeed.
                If IsKeyExist(HKEY_LOCAL_MACHINE, subkey, "") Then
                    If IsUserAdmin(HKEY_LOCAL_MACHINE, "TSpi_CSTA", "") = True Then
                        SetRegValue(HKEY_LOCAL_MACHINE, subkey, "IPKey", "1")
                    End If
                End If
            Else
                If IsKeyExist(HKEY_CURRENT_USER, subkey, "") Then
                    SetRegValue(HKEY_CURRENT_USER, subkey, "IPKey", "1")
                End If
            End If
        End If

        ' Stage two runs for non-admin users and only while the user's PreferredEDNs key is
        ' absent, so once it has been created later runs skip this copy.
        If bAdminMode = False Then
            ' This code aims at updating registry in user env.
            ' in order to keep configuration information.

            If IsKeyExist(HKEY_CURRENT_USER, "Software\Lormevan\TSpi_CSTA\PreferredEDNs", "") = False Then

                CreateNewKey(HKEY_CURRENT_USER, "Software\Lormevan\TSpi_CSTA\PreferredEDNs")

                ' sValue counts the entries added to the user list; it is kept as a string and
                ' converted with CDbl each time, and adding stops once it reaches 2.
                sValue = "0"

                ' Add the past preferred EDN to the preferred EDNs list
                ' if this one exists then add it to the HKCU part instead of the HKLM part.
                sSavedEDN = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCDial", _
                                                       "Preference", "Preferred Line", "")
                ' The old Preferred Line is seeded only when it starts with the ten-character
                ' phone prefix, and its IPKey flag is taken from the local-machine entry of the
                ' same number.
                If Strings.Left(sSavedEDN, 10) = LORMEVAN_PHONE_ID Then
                    sSavedEDN = getNumberFromPreferredLine(sSavedEDN)
                    sIPKeyValue = oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "TSpi_CSTA\PreferredEDNs", _
                                                             sSavedEDN, "IPKey", "")
                    If Len(Trim$(sIPKeyValue)) > 0 Then
                        ' bAdminMode is False in this branch, so AddPreferredEDNKey writes under
                        ' the current-user hive.
                        AddPreferredEDNKey("Software\Lormevan\TSpi_CSTA\PreferredEDNs\" & sSavedEDN, True)
                    Else
                        AddPreferredEDNKey("Software\Lormevan\TSpi_CSTA\PreferredEDNs\" & sSavedEDN, False)
                    End If
                    sValue = CStr(CDbl(sValue) + 1)
                End If

                ' Get all keys and subkeys under HKLM PreferredEDNs key
                If GetSubKeys(HKEY_LOCAL_MACHINE, "Software\Lormevan\TSpi_CSTA\PreferredEDNs", colKeys, sSavedEDN, "") Then
                    '
                    ' Copy all last IP EDN preferred EDNs set in the HKLM part
                    ' into the HKCU part (max count allowed = 2)
                    For nCounter = 1 To colKeys.Count
                        sLine = colKeys.Item(nCounter)

                        ' Example: if the saved line was added, sValue is "1" and only the first
                        ' machine entry is copied; without it the first two are copied, and the
                        ' loop keeps running without adding more.
                        If CDbl(sValue) < 2 Then
                            sIPKeyValue = oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "TSpi_CSTA\PreferredEDNs", _
                                                                     sLine, "IPKey", "")

                            If Len(Trim$(sIPKeyValue)) > 0 Then
                                AddPreferredEDNKey("Software\Lormevan\TSpi_CSTA\PreferredEDNs\" & sLine, True)
                            Else
                                AddPreferredEDNKey("Software\Lormevan\TSpi_CSTA\PreferredEDNs\" & sLine, False)
                            End If
                            sValue = CStr(CDbl(sValue) + 1)
                        End If
                    Next
                End If
            End If
        End If

        If bAdminMode = False Then

            ' Stage three: when the user has no provider key yet, it is created and the machine
            ' EdnIP is copied into it unless the user already has an EdnIP.
            If IsKeyExist(HKEY_CURRENT_USER, REG_KEY_IP_PROVIDER, "") = False Then
                CreateNewKey(HKEY_CURRENT_USER, REG_KEY_IP_PROVIDER)
                If Len(Trim$(sCurEDN)) > 0 Then
                    sUserEDN = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "TSpi_CSTA", "Provider", "EdnIP", "")
                    If Len(Trim$(sUserEDN)) = 0 Then
                        oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "TSpi_CSTA", "Provider", "EdnIP", sCurEDN)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub UpdateProviderIPEDN(ByRef edn As String)
        ' In admin mode the write happens only if IsUserAdmin succeeds and is otherwise skipped
        ' without notice; in non-admin mode it always goes to the current-user hive.
        If bAdminMode = True Then
            If IsUserAdmin(HKEY_LOCAL_MACHINE, "TSpi_CSTA", "") = True Then
                oRegObj.SaveSettingToHKey(HKEY_LOCAL_MACHINE, "TSpi_CSTA", "Provider", "EdnIP", edn)
            End If
        Else
            oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "TSpi_CSTA", "Provider", "EdnIP", edn)
        End If
    End Sub

    Private Sub AddPreferredEDNKey(ByRef SubKey As String, ByRef bIPKey As Boolean)
        Dim nTmp As Integer
        Dim bIsKeyExisting As Boolean
        Dim colKeys As New Collection
        Dim sValue As String
        Dim bIPKeySaved As Boolean

        ' In admin mode the subkey is written under the local-machine hive only after IsUserAdmin
        ' succeeds; otherwise nothing changes.
        If bAdminMode = True Then
            If IsUserAdmin(HKEY_LOCAL_MACHINE, "TSpi_CSTA", "") = True Then
                CreateNewKey(HKEY_LOCAL_MACHINE, SubKey)
                ' True stores IPKey as "1"; False removes any existing IPKey, so readers that test
                ' IPKey for a non-blank value see a plain line.
                If bIPKey = True Then
                    SetRegValue(HKEY_LOCAL_MACHINE, SubKey, "IPKey", "1")
                Else
                    RegDeleteOldValue(HKEY_LOCAL_MACHINE, SubKey, "IPKey")
                End If
            End If
        Else
            CreateNewKey(HKEY_CURRENT_USER, SubKey)
            If bIPKey = True Then
                SetRegValue(HKEY_CURRENT_USER, SubKey, "IPKey", "1")
            Else
                RegDeleteOldValue(HKEY_CURRENT_USER, SubKey, "IPKey")
            End If
            ' Update Pbx Ednkey which contains the IpKey + EDN value
            If GetFullSubKeys(HKEY_CURRENT_USER, "Software\Lormevan\TSpi_CSTA\PreferredEDNs", colKeys, "") Then
            End If
            ' When GetFullSubKeys reports exactly one entry under the user's list, a further fixed
            ' subkey is created beside it.
            If colKeys.Count = 1 Then
                CreateNewKey(HKEY_CURRENT_USER, "Software\Lormevan\TSpi_CSTA\PreferredEDNs\RTYUE")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rewrites the preferred list so that, besides the new number, only the last number used
    ''' remains, then adds or updates the new number's own entry.
    ''' </summary>
    Private Sub UpdatePreferredEDNKeys(ByRef sNewEdn As String, ByRef bIPKey As Boolean)
        Dim nCounter As Short
        Dim sLine As String
        Dim colKeys As New Collection
        Dim sValue As String
        Dim sLast_Edn As String

        If bAdminMode = True Then
            '
            ' Work on HKLM part
            ' 
            sLast_Edn = GetLastEdnUsed(HKEY_LOCAL_MACHINE, sNewEdn, bIPKey)

            If Len(sLast_Edn) = 0 Then
                sLast_Edn = GetLastLastEdnUsed(HKEY_LOCAL_MACHINE, sNewEdn, bIPKey)
            End If

            If GetSubKeys(HKEY_LOCAL_MACHINE, "Software\Lormevan\TSpi_CSTA\PreferredEDNs", colKeys, "", "") Then
                For nCounter = 1 To colKeys.Count
                    sLine = colKeys.Item(nCounter)

                    ' The new number's subkey is never deleted here; AddPreferredEDNKey at the end
                    ' refreshes its IPKey flag.
                    If sLine <> sNewEdn Then
                        ' Example: with subkeys A, B and C, new number B and last number A, A is
                        ' kept and, if it has IPKey, becomes the provider EdnIP; C is deleted, and
                        ' if C had IPKey the provider EdnIP is deleted too.
                        If sLine = sLast_Edn Then
                            sValue = oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "TSpi_CSTA\PreferredEDNs", sLine, "IPKey", "")
                            If Len(Trim$(sValue)) > 0 Then
                                UpdateProviderIPEDN(sLine)
                            End If
                        Else
                            sValue = oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "TSpi_CSTA\PreferredEDNs", colKeys.Item(nCounter), "IPKey", "")
                            If Len(Trim$(sValue)) > 0 Then
                                ' Deleting an IP-flagged entry also removes the provider EdnIP, so
                                ' EdnIP does not name a number that has left the list.
                                oRegObj.DeleteKey(HKEY_LOCAL_MACHINE, "TSpi_CSTA", "Provider", "EdnIP")
                            End If
                            ' Unlike the writes in AddPreferredEDNKey and UpdateProviderIPEDN,
                            ' these deletions are not gated by IsUserAdmin.
                            RegDeleteOldKey(HKEY_LOCAL_MACHINE, "Software\Lormevan\TSpi_CSTA\PreferredEDNs", colKeys.Item(nCounter))
                        End If
                    End If
                Next
            End If
        Else
            '
            ' Work on HKCU part
            '            
            sLast_Edn = GetLastEdnUsed(HKEY_CURRENT_USER, sNewEdn, bIPKey)

            If Len(sLast_Edn) = 0 Then
                sLast_Edn = GetLastLastEdnUsed(HKEY_CURRENT_USER, sNewEdn, bIPKey)
            End If

            ' Same pruning as above, carried out in the current-user hive.
            If GetSubKeys(HKEY_CURRENT_USER, "Software\Lormevan\TSpi_CSTA\PreferredEDNs", colKeys, "", "") Then
                For nCounter = 1 To colKeys.Count
                    sLine = colKeys.Item(nCounter)
                    If sLine <> sNewEdn Then
                        If sLine = sLast_Edn Then
                            sValue = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "TSpi_CSTA\PreferredEDNs", sLine, "IPKey", "")
                            If Len(Trim$(sValue)) > 0 Then
                                UpdateProviderIPEDN(sLine)
                            End If
                        Else
                            sValue = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "TSpi_CSTA\PreferredEDNs", sLine, "IPKey", "")
                            If Len(Trim$(sValue)) > 0 Then
                                oRegObj.DeleteKey(HKEY_CURRENT_USER, "TSpi_CSTA", "Provider", "EdnIP")
                            End If
                            RegDeleteOldKey(HKEY_CURRENT_USER, "Software\Lormevan\TSpi_CSTA\PreferredEDNs", sLine)
                        End If
                    End If
                Next
            End If
        End If

        ' Runs after the pruning in either mode, so the new number's entry is created if missing
        ' and its IPKey set or cleared to match bIPKey.
        AddPreferredEDNKey("Software\Lormevan\TSpi_CSTA\PreferredEDNs\" & sNewEdn, bIPKey)

    End Sub

End Class
