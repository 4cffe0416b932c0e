' Mirrors global and per-user settings read through an aocCS.CaocCentralServices connection into
' typed property objects, and copies them to the current user's registry. InitConnection sets the
' server address, port, HTTPS flag and timeout. InitTabs must run before the read, save and dump
' methods, because those only walk the two Hashtables it fills. ReadGlobalInfo and ReadUserInfo
' load values and availability from the service, and WriteGlobalInfoToReg and WriteUserInfoToReg
' save the entries whose write flag is set. WriteUserProperties pushes profile, topology, version,
' state and rights back to the service and commits them, while cCSProperty and its Integer and
' String subclasses each hold one value with its registry key and value name.
Option Strict Off
Option Explicit On

Imports aocCS
Imports System.Console
Imports Microsoft.Win32
''' <summary>
''' Owns the service connection and the two property tables, and is the single entry point that
''' callers use to read, store and look up these settings.
''' </summary>
Public Class cCentralServices

    ''' <summary>
    ''' Created with the instance; every service call below goes through this one object, and
    ''' MyAocCS hands out the same reference.
    ''' </summary>
    Dim oAocCs As New aocCS.CaocCentralServices
    ''' <summary>
    ''' Maps the property name used to query the service (e.g. "OXO_release") to its property
    ''' object. It stays empty until InitTabs runs.
    ''' </summary>
    Dim mvarGlobalTab As New Hashtable
    ''' <summary>
    ''' Keyed by CSUserData names, which double as the property names passed to the service and as
    ''' the lookup keys for MyUserProperty.
    ''' </summary>
    Dim mvarUserTab As New Hashtable

    ''' <summary>
    ''' Every global field uses the same settings key, but its registry value name differs from its
    ''' table key, e.g. the service's "OXO_release" is stored as "CSPBXRelease". Passing True makes
    ''' each one writable by default.
    ''' </summary>
    Dim mvarGlobalOXO_release As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSPBXRelease", True)
    Dim mvarGlobalOXO_cpuid As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSCPUID", True)
    Dim mvarGlobalOXO_OnlineUpdateURL As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSOnlineUpdateURL", True)
    Dim mvarGlobalOXO_OnlineUpdateEnabled As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSGlobOnlineUpdateEnabled", True)
    Dim mvarGlobalOXO_OnlineUpdatebyUser As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSGlobOnlineUpdateByUser", True)
    Dim mvarGlobalOXO_userVmailNotificationOptions As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSGlobVMailNotificationOption", True)
    Dim mvarGlobalOXO_customerIDName As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSCustomerName", True)
    Dim mvarGlobalOXO_customerIDAddress As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSCustomerAddress", True)
    Dim mvarGlobalOXO_customerIDPerson As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSCustomerPerson", True)
    Dim mvarGlobalOXO_customerIDPhone As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSCustomerPhone", True)
    Dim mvarGlobalOXO_customerIDFax As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSCustomerFax", True)
    Dim mvarGlobalOXO_VoIPBoardAddress As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSVoIPBoardAddress", True)
    Dim mvarGlobalOXO_OnlineUpdateCheck As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSGlogOnlineUpdateKey", True)
    Dim mvarGlobalOXO_OnlineUpdateAuto As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSGlogOnlineUpdateAuto", True)

    ''' <summary>
    ''' These three use the parameterless constructor, so they have no registry key and their write
    ''' flag stays False; WriteUserInfoToReg skips them and they only carry values read from the
    ''' service.
    ''' </summary>
    Dim mvarUser_Name As New cCSpropertyString
    Dim mvarUser_firstName As New cCSpropertyString
    Dim mvarUser_mainNumber As New cCSpropertyString
    Dim mvarUser_setType As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSUserSetType", True)
    Dim mvarUser_emailAddress As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSUserEmailAddress", True)
    Dim mvarUser_emailNotifAddress As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSUserEmailNotifAddress", True)
    Dim mvarUser_VmailNotifOption As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSUserVmailNotifOption", True)
    Dim mvarUser_PIMphonyType As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSUserPIMphonyType", True)
    Dim mvarUser_PIMphonyProfil As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSUserPIMphonyProfil", True)
    Dim mvarUser_PIMphonyTopology As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSUserPIMphonyTopology", True)
    Dim mvarUser_macAddress As New cCSpropertyString("Software\Lormevan\4902\AOCPhone\Settings", "CSUserMacAddress", True)
    Dim mvarUser_State As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSUserState", True)
    Dim mvarUser_OnlineUpdateEnabled As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSUserOnlineUpdateEnabled", True)
    Dim mvarUser_OnlineUpdatebyUser As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSUserOnlineUpdateByUser", True)
    Dim mvarUser_OnlineUpdatecheck As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSUserOnlineUpdateCheck", True)
    Dim mvarUser_OnlineUpdateauto As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSUserOnlineUpdateAuto", True)
    Dim mvarUser_OnlineUpdatetoBeUpdated As New cCsPropertyLong("Software\Lormevan\4902\AOCPhone\Settings", "CSUserOnlineUpdateToBeUpdated", True)


    ''' <summary>
    ''' Mode starts as CS_NORMALMODE; the code here only stores and returns the mode and never
    ''' branches on it.
    ''' </summary>
    Public Shared CS_NORMALMODE As Integer = 1
    Public Shared CS_GRADUATEDMODE As Integer = 2

    ''' <summary>
    ''' The port is kept as text because InitConnection parses it with Val before passing it on.
    ''' </summary>
    Public Shared CS_DEFAULTPORT As String = "8892"
    Public Shared CS_DEFAULTTIMEOUT As Integer = 20000

    ''' <summary>
    ''' Bit mask that IsOnOTS tests against the capabilities reported by the service.
    ''' </summary>
    Shared CSCapsGlobal As Long = 1

    Dim mvarMode As Integer = CS_NORMALMODE
    ''' <summary>
    ''' Keeps InitTabs from running twice; a second Add of an existing key would throw
    ''' ArgumentException.
    ''' </summary>
    Dim bIsTabInitialized As Boolean = False


    Public ReadOnly Property Name() As String
        Get
            ' A stored value of exactly one space is reported as empty. For example, " " gives "",
            ' while "Smith" and "  " (two spaces) come back unchanged.
            If String.Compare(mvarUser_Name.Value, " ") = 0 Then
                Return String.Empty
            Else
                Return mvarUser_Name.Value
            End If
        End Get
    End Property

    Public ReadOnly Property Firstname() As String
        Get
            ' Applies the same single-space rule as Name, here to the first name.
            If String.Compare(mvarUser_firstName.Value, " ") = 0 Then
                Return String.Empty
            Else
                Return mvarUser_firstName.Value
            End If
        End Get
    End Property
    Public Property Mode() As Integer
        Get
            Return mvarMode
        End Get
        Set(ByVal Value As Integer)
            mvarMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Registers each property object under the name the service knows it by, so the read loops can
    ''' pass the table key straight to the service.
    ''' </summary>
    Sub InitTabs()
        If (bIsTabInitialized = False) Then

            ' Clearing first keeps the Add calls from failing on keys that were already present.
            mvarGlobalTab.Clear()
            mvarGlobalTab.Add("OXO_release", mvarGlobalOXO_release)
            mvarGlobalTab.Add("OXO_cpuid", mvarGlobalOXO_cpuid)
            mvarGlobalTab.Add("OnlineUpdate_url", mvarGlobalOXO_OnlineUpdateURL)
            mvarGlobalTab.Add("OnlineUpdate_enabled", mvarGlobalOXO_OnlineUpdateEnabled)
            mvarGlobalTab.Add("OXO_customerIDName", mvarGlobalOXO_customerIDName)
            mvarGlobalTab.Add("OXO_customerIDAddress", mvarGlobalOXO_customerIDAddress)
            mvarGlobalTab.Add("User_vmailNotificationOptions", mvarGlobalOXO_userVmailNotificationOptions)
            mvarGlobalTab.Add("OXO_customerIDPerson", mvarGlobalOXO_customerIDPerson)
            mvarGlobalTab.Add("OXO_customerIDTelephone", mvarGlobalOXO_customerIDPhone)
            mvarGlobalTab.Add("OXO_customerIDFax", mvarGlobalOXO_customerIDFax)
            mvarGlobalTab.Add("VoIPBoardAddress", mvarGlobalOXO_VoIPBoardAddress)
            mvarGlobalTab.Add("OnlineUpdate_check", mvarGlobalOXO_OnlineUpdateCheck)
            mvarGlobalTab.Add("OnlineUpdate_auto", mvarGlobalOXO_OnlineUpdateAuto)

            'Init USER
            mvarUserTab.Clear()
            mvarUserTab.Add(CSUserData.USER_NAME, mvarUser_Name)
            mvarUserTab.Add(CSUserData.USER_FIRST_NAME, mvarUser_firstName)
            mvarUserTab.Add(CSUserData.USER_MAIN_NUMBER, mvarUser_mainNumber)
            mvarUserTab.Add(CSUserData.PIMPHONY_TYPE, mvarUser_PIMphonyType)
            mvarUserTab.Add(CSUserData.PIMPHONY_PROFIL, mvarUser_PIMphonyProfil)
            mvarUserTab.Add(CSUserData.PIMPHONY_TOPOLOGY, mvarUser_PIMphonyTopology)
            mvarUserTab.Add(CSUserData.PIMPHONY_MAC_ADDRESS, mvarUser_macAddress)

            mvarUserTab.Add(CSUserData.ONLINE_UPDATE_ENABLED, mvarUser_OnlineUpdateEnabled)
            mvarUserTab.Add(CSUserData.ONLINE_UPDATE_BY_USER, mvarUser_OnlineUpdatebyUser)
            mvarUserTab.Add(CSUserData.ONLINE_UPDATE_CHECK, mvarUser_OnlineUpdatecheck)
            mvarUserTab.Add(CSUserData.ONLINE_UPDATE_AUTO, mvarUser_OnlineUpdateauto)
            mvarUserTab.Add(CSUserData.ONLINE_UPDATE_TOBEUPDATED, mvarUser_OnlineUpdatetoBeUpdated)


            mvarUserTab.Add(CSUserData.USER_SET_TYPE, mvarUser_setType)
            mvarUserTab.Add(CSUserData.USER_EMAIL_ADDRESS, mvarUser_emailAddress)
            mvarUserTab.Add(CSUserData.USER_EMAIL_NOTIF_ADDRESS, mvarUser_emailNotifAddress)
            mvarUserTab.Add(CSUserData.USER_VMAIL_NOTIF_OPT, mvarUser_VmailNotifOption)
            mvarUserTab.Add(CSUserData.USER_STATE, mvarUser_State)

            bIsTabInitialized = True
        End If
    End Sub


    ''' <summary>
    ''' Asks every global property to save itself, and each subclass checks its own write flag.
    ''' Hashtable order is not defined, but each save touches a separate value, so the order does
    ''' not matter.
    ''' </summary>
    Sub WriteGlobalInfoToReg()

        Dim myEnum As IDictionaryEnumerator
        Dim myProperty As cCSProperty
        myEnum = mvarGlobalTab.GetEnumerator()

        If Not (myEnum Is Nothing) Then

            While myEnum.MoveNext
                myProperty = CType(myEnum.Value, cCSProperty)
                If Not (myProperty Is Nothing) Then
                    myProperty.SavePropInReg()
                End If
            End While
        End If

    End Sub

    ''' <summary>
    ''' Works like WriteGlobalInfoToReg over the user table. The name, first name and main number
    ''' entries are skipped because their write flag is False.
    ''' </summary>
    Sub WriteUserInfoToReg()

        Dim myEnum As IDictionaryEnumerator
        Dim myProperty As cCSProperty
        myEnum = mvarUserTab.GetEnumerator()

        If Not (myEnum Is Nothing) Then

            While myEnum.MoveNext
                myProperty = CType(myEnum.Value, cCSProperty)
                If Not (myProperty Is Nothing) Then
                    myProperty.SavePropInReg()
                End If
            End While
        End If

    End Sub

    ''' <summary>
    ''' For each global entry, calls the string or integer read on the service according to the
    ''' property's type tag, then copies the value and availability into the property object.
    ''' </summary>
    Sub ReadGlobalInfo()


        Dim hr As Integer
        Dim i, j As Integer
        Dim s As String
        Dim myEnum As IDictionaryEnumerator
        Dim myProperty As cCSProperty
        Dim myLongProp As cCsPropertyLong
        Dim myStringProp As cCSpropertyString

        Dim mystr As String = String.Empty

        myEnum = mvarGlobalTab.GetEnumerator()

        If Not (myEnum Is Nothing) Then

            While myEnum.MoveNext
                myProperty = CType(myEnum.Value, cCSProperty)
                If Not (myProperty Is Nothing) Then
                    If myProperty.GetCsType = cCSProperty.PROPERTY_STRINGTYPE Then
                        ' mystr and i are shared across loop iterations; they are only copied out
                        ' when hr is 0, so a failed read leaves the property's previous value and
                        ' availability in place.
                        hr = oAocCs.ReadGlobalPropertyString(CType(myEnum.Key, String), mystr, i)
                        If (hr = 0) Then
                            myStringProp = CType(myProperty, cCSpropertyString)

                            ' With Option Strict Off, the Object key is compared to the string as
                            ' text.
                            If myEnum.Key = "VoIPBoardAddress" Then
                                ' Only the VoIP board address goes through ReformatIPAddress
                                ' before it is stored.
                                myStringProp.Value = ReformatIPAddress(mystr)
                            ElseIf myEnum.Key = "OnlineUpdate_url" Then
                                ' When the service returns an empty URL, the write flag is cleared
                                ' so that WriteGlobalInfoToReg does not replace the registry value
                                ' with an empty string.
                                If mystr.Length <= 0 Then
                                    'If we have not determined this key previously, we don't want to write a default value
                                    mvarGlobalOXO_OnlineUpdateURL.IsWriteToReg = False
                                End If
                                myStringProp.Value = mystr
                            Else
                                myStringProp.Value = mystr
                            End If
                            ' Availability takes the third output of the service read, whatever
                            ' code the service reports.
                            myStringProp.Availability = i
                        End If

                    ElseIf myProperty.GetCsType = cCSProperty.PROPERTY_LONGTYPE Then
                        ' Integer properties go through ReadGlobalPropertyInt, and j holds the
                        ' value in the same way mystr does for strings.
                        hr = oAocCs.ReadGlobalPropertyInt(CType(myEnum.Key, String), j, i)
                        If (hr = 0) Then
                            myLongProp = CType(myProperty, cCsPropertyLong)
                            myLongProp.Value = j
                            myLongProp.Availability = i
                        End If
                    End If
                End If
            End While
        End If


    End Sub

    ''' <summary>
    ''' Same flow as ReadGlobalInfo, but it uses the user read calls and has no per-key special
    ''' cases.
    ''' </summary>
    Sub ReadUserInfo()
        Dim hr As Integer
        Dim i, j As Integer
        Dim s As String
        Dim myEnum As IDictionaryEnumerator
        Dim myProperty As cCSProperty
        Dim myLongProp As cCsPropertyLong
        Dim myStringProp As cCSpropertyString
        Dim mystr As String = String.Empty
        myEnum = mvarUserTab.GetEnumerator()
        If Not (myEnum Is Nothing) Then
            While myEnum.MoveNext
                myProperty = CType(myEnum.Value, cCSProperty)
                If Not (myProperty Is Nothing) Then
                    If myProperty.GetCsType = cCSProperty.PROPERTY_STRINGTYPE Then
                        hr = oAocCs.ReadUserPropertyString(CType(myEnum.Key, String), mystr, i)
                        If (hr = 0) Then
                            ' Looking the key up again returns the same object as myProperty, so
                            ' the value is written into the table entry itself.
                            myStringProp = CType(mvarUserTab(myEnum.Key), cCSpropertyString)
                            myStringProp.Value = mystr
                            myStringProp.Availability = i
                        End If
                    ElseIf myProperty.GetCsType = cCSProperty.PROPERTY_LONGTYPE Then
                        hr = oAocCs.ReadUserPropertyInt(CType(myEnum.Key, String), j, i)
                        If (hr = 0) Then
                            myLongProp = CType(mvarUserTab(myEnum.Key), cCsPropertyLong)
                            myLongProp.Value = j
                            myLongProp.Availability = i
                        End If
                    End If

                End If
            End While
        End If


    End Sub

    ''' <summary>
    ''' Sends the profile and topology, then the versions, then updated state and rights, and
    ''' commits. Only a failed profile write stops the sequence early; the function returns the hr
    ''' of the last call reached.
    ''' </summary>
    Function WriteUserProperties() As Integer

        Dim hr As Integer
        Dim b As Integer
        Dim rs As Integer
        Dim rights As Integer
        Dim lState As Integer


        ' Values come from mvarUser_PIMphonyProfil and mvarUser_PIMphonyTopology, which callers
        ' can change through MyUserProfil and MyUserTopology before calling this.
        hr = oAocCs.WriteUserPropertyInt(CSUserData.PIMPHONY_PROFIL, mvarUser_PIMphonyProfil.Value)
        If (hr = 0) Then
            ' This hr is overwritten by the next write before anything checks it.
            hr = oAocCs.WriteUserPropertyInt(CSUserData.PIMPHONY_TOPOLOGY, mvarUser_PIMphonyTopology.Value)

            'fill Current and Installed Version
            Dim myreg As New CRegSettings
            ' Joins Version and Build with a dot, so "2" and "10" give "2.10", and two missing
            ' values give ".".
            Dim mystr_build As String = myreg.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "4902", "Install", "Version", "") + "." + myreg.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "4902", "Install", "Build", "")
            ' Val(Trim(...)) gives 0 for "0", for blank text or for non-numeric text, so any of
            ' these counts as not configured, while "1" counts as configured.
            Dim bNotConfigured As Boolean = (Val(Trim(myreg.GetSettingFromHKey(HKEY_CURRENT_USER, "4902", "Install", "IsWizConfigured", False))) = 0)
            If (bNotConfigured) Then
                ' The installed version is written only while not configured, whereas the current
                ' version on the next step is written every time.
                hr = oAocCs.WriteUserPropertyString(CSUserData.PIMPHONY_INSTALLED_VERSION, mystr_build)
            End If

            hr = oAocCs.WriteUserPropertyString(CSUserData.PIMPHONY_CURRENT_VERSION, mystr_build)

            'Update state with 1 | 4
            hr = oAocCs.ReadUserPropertyInt(CSUserData.PIMPHONY_STATE, lState, b)
            ' OR with 5 sets bits 0 and 2 and keeps the others, e.g. a state of 2 becomes 7. If
            ' the read fails, the state is not written.
            If (hr = 0) Then
                lState = lState Or 5
                hr = oAocCs.WriteUserPropertyInt(CSUserData.PIMPHONY_STATE, lState)
            End If

            'Update Rights with CSHTTPS mode
            hr = oAocCs.ReadUserPropertyInt(CSUserData.USER_RIGHTS, rights, b)
            ' Only the exact string "1" sets bit 1 of the rights. Any other value, including a
            ' missing one, clears it. For example, 6 becomes 7 when the value is "1", and 7
            ' becomes 6 otherwise. When the read fails, the rights are left unwritten.
            If (hr = 0) Then
                Dim mystrhttps As String = myreg.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "CSHttps", "")
                If (mystrhttps = "1") Then
                    rights = rights Or 1L   ' Set https capability
                Else
                    rights = rights And (Not 1L)   ' reset https capability
                End If
                hr = oAocCs.WriteUserPropertyInt(CSUserData.USER_RIGHTS, rights)
            End If

            ' The commit runs only when the rights were read and written, so the profile,
            ' topology, version and state writes stay uncommitted otherwise.
            If (hr = 0) Then
                hr = oAocCs.CommitUserProperties()
            End If
        End If
        ' Returns the first failure when the profile write fails; otherwise it returns the code of
        ' the last read, write or commit that ran.
        WriteUserProperties = hr

    End Function

    ''' <summary>
    ''' Prints every global entry to the console, one key and Dump line each, in Hashtable order.
    ''' </summary>
    Sub DumpGlobalTab()

        Dim myenum As System.Collections.IDictionaryEnumerator = mvarGlobalTab.GetEnumerator()
        Dim myPropValue As cCSProperty
        myenum.Reset()
        System.Console.WriteLine("")
        System.Console.WriteLine("------------------Global Data List --------------------")
        While myenum.MoveNext()
            ' The label reads "User Property" for global entries too.
            System.Console.Write("User Property : {0}  ", myenum.Key)
            myPropValue = CType(myenum.Value, cCSProperty)
            myPropValue.Dump()
        End While
        System.Console.WriteLine("------------------Global Data -------------------------")

    End Sub

    ''' <summary>
    ''' Console listing of the user table, in the same form as DumpGlobalTab.
    ''' </summary>
    Sub DumpUserTab()

        Dim myenum As IDictionaryEnumerator = mvarUserTab.GetEnumerator()
        Dim myPropValue As cCSProperty
        myenum.Reset()
        System.Console.WriteLine("")
        System.Console.WriteLine("------------------User Data List --------------------")
        While myenum.MoveNext()
            System.Console.Write("User Property : {0}  ", myenum.Key)
            myPropValue = CType(myenum.Value, cCSProperty)
            myPropValue.Dump()
        End While
        System.Console.WriteLine("------------------User Data -------------------------")

    End Sub

    ''' <summary>
    ''' Returns 0 when the capability bit is set, -38 when it is clear, or the service's own code
    ''' when the query fails. For example, capabilities 3 give 0 and capabilities 2 give -38.
    ''' </summary>
    Function IsOnOTS() As Integer
        Dim hr As Integer
        Dim i As Long
        hr = oAocCs.GetCapabilities(i)
        If (hr = 0) Then
            If ((i And CSCapsGlobal) <> 0) Then
                IsOnOTS = 0
            Else
                IsOnOTS = -38
            End If
        Else
            IsOnOTS = hr
        End If

    End Function
    ''' <summary>
    ''' Val reads the leading digits of the port, so "8892" gives 8892, "80x" gives 80 and "abc"
    ''' gives 0; the result is narrowed to Integer under Option Strict Off.
    ''' </summary>
    Function InitConnection(ByVal sCSIpAddress As String, ByVal sCSPort As String, ByVal lCSTimeout As Long, ByVal bHttpsMode As Boolean) As Long


        Dim iCsPort As Integer
        iCsPort = Val(sCSPort)
        Dim l As Long
        l = oAocCs.SetConnectionParameters2(sCSIpAddress, iCsPort, bHttpsMode, lCSTimeout)
        InitConnection = l
    End Function


    ''' <summary>
    ''' Exposes the shared connection, so calls made through it act on the same session as this
    ''' class.
    ''' </summary>
    ReadOnly Property MyAocCS() As aocCS.CaocCentralServices
        Get
            MyAocCS = oAocCs
        End Get
    End Property
    ''' <summary>
    ''' This accessor and the ones after it return the live field objects, not copies, so changes
    ''' made through them are seen by the read, write and save methods.
    ''' </summary>
    ReadOnly Property MyUserPIMphonyType() As cCsPropertyLong

        Get
            MyUserPIMphonyType = mvarUser_PIMphonyType
        End Get
    End Property

    ReadOnly Property MyUserProfil() As cCsPropertyLong

        Get
            MyUserProfil = mvarUser_PIMphonyProfil
        End Get
    End Property

    ReadOnly Property MyUserTopology() As cCsPropertyLong

        Get
            MyUserTopology = mvarUser_PIMphonyTopology
        End Get
    End Property

    ReadOnly Property MyUserEDN() As cCSpropertyString
        Get
            MyUserEDN = mvarUser_mainNumber
        End Get
    End Property


    ''' <summary>
    ''' Default indexer over the user table. An unknown name returns Nothing, and a Nothing name
    ''' also gives Nothing because the ArgumentNullException from ContainsKey is caught.
    ''' </summary>
    Default ReadOnly Property MyUserProperty(ByVal sPropName As String) As cCSProperty
        Get
            Try
                If (mvarUserTab.ContainsKey(sPropName)) Then
                    MyUserProperty = CType(mvarUserTab.Item(sPropName), cCSProperty)
                Else
                    MyUserProperty = Nothing
                End If
            Catch ex As Exception
                MyUserProperty = Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same lookup rules as MyUserProperty, here over the global table.
    ''' </summary>
    ReadOnly Property MyGlobalProperty(ByVal sPropName As String) As cCSProperty
        Get
            Try
                If (mvarGlobalTab.ContainsKey(sPropName)) Then
                    MyGlobalProperty = CType(mvarGlobalTab.Item(sPropName), cCSProperty)
                Else
                    MyGlobalProperty = Nothing
                End If
            Catch ex As Exception
                MyGlobalProperty = Nothing
            End Try

        End Get
    End Property

    ReadOnly Property MyUserMacAddress() As cCSpropertyString

        Get
            MyUserMacAddress = mvarUser_macAddress
        End Get
    End Property

End Class

''' <summary>
''' Base for one setting: it holds the registry location and availability, while subclasses supply
''' the value, its type tag, Dump and the save rule.
''' </summary>
Public Class cCSProperty

    ''' <summary>
    ''' Type tags returned by GetCsType; the read loops use them to choose between the string and
    ''' integer service calls.
    ''' </summary>
    Public Shared PROPERTY_LONGTYPE As Integer = 0
    Public Shared PROPERTY_STRINGTYPE As Integer = 1

    Public Shared PROPERTY_NC As Integer = 0
    Public Shared PROPERTY_READ As Integer = 1
    Public Shared PROPERTY_WRITE As Integer = 2


    Protected mvarRegKey As String
    Protected mvarRegValue As String
    Protected mvarRegValueData As String
    Protected mvarAvailability As Integer
    ''' <summary>
    ''' Gate checked by the subclasses' SavePropInReg; it starts False, so only constructors that
    ''' pass True make a property savable.
    ''' </summary>
    Protected mvarbIsWrite As Boolean = False

#Region "Property Getters/Setters"

    Property RegValueData() As String
        Get
            RegValueData = mvarRegValueData
        End Get
        Set(ByVal Value As String)
            mvarRegValueData = Value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing in the base; each subclass overrides it to save its typed value.
    ''' </summary>
    Overridable Sub SavePropInReg()
    End Sub
    Property RegValue() As String
        Get
            RegValue = mvarRegValue
        End Get
        Set(ByVal Value As String)
            mvarRegValue = Value
        End Set
    End Property

    Property RegKeyValue() As String
        Get
            RegKeyValue = mvarRegKey
        End Get
        Set(ByVal Value As String)
            mvarRegKey = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Opens the key under HKEY_CURRENT_USER, creating it if it is missing, and reads the named
    ''' value into RegValueData. Any exception is swallowed and leaves the old data.
    ''' </summary>
    Sub ReadReg()
        Try
            Dim rk As RegistryKey
            rk = Registry.CurrentUser.CreateSubKey(mvarRegKey)
            mvarRegValueData = CStr(rk.GetValue(mvarRegValue))
            rk.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores valdata under the named value of the current user key, creating the key when needed.
    ''' Errors are swallowed, so a Nothing value, which makes SetValue throw, writes nothing.
    ''' </summary>
    Protected Sub SaveReg(ByVal valdata As Object)

        Try
            Using rk As RegistryKey = Registry.CurrentUser.CreateSubKey(mvarRegKey)
                rk.SetValue(mvarRegValue, valdata)
            End Using
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Saves RegValueData rather than a typed value, under the same rules as the overload above.
    ''' </summary>
    Sub SaveReg()
        Try
            Using rk As RegistryKey = Registry.CurrentUser.CreateSubKey(mvarRegKey)
                rk.SetValue(mvarRegValue, mvarRegValueData)
            End Using
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns False when deletion throws, for example when the named value does not exist.
    ''' CreateSubKey means a missing key is created before the delete is tried.
    ''' </summary>
    Function DelReg() As Boolean
        Try
            Using rk As RegistryKey = Registry.CurrentUser.CreateSubKey(mvarRegKey)
                If rk IsNot Nothing Then
                    rk.DeleteValue(mvarRegValue)
                End If
            End Using
            DelReg = True
        Catch ex As Exception
            DelReg = False
        End Try

    End Function

    Sub New()
        mvarbIsWrite = False
    End Sub

    ''' <summary>
    ''' Sets the registry data directly; the overload below leaves it as Nothing.
    ''' </summary>
    Public Sub New(ByVal sRegKey As String, ByVal sRegValue As String, ByVal sRegValueData As String, ByVal bIsWrite As Boolean)
        mvarRegKey = sRegKey
        mvarRegValue = sRegValue
        mvarRegValueData = sRegValueData
        mvarbIsWrite = bIsWrite
    End Sub


    Public Sub New(ByVal sRegKey As String, ByVal sRegValue As String, ByVal bIsWrite As Boolean)
        mvarRegKey = sRegKey
        mvarRegValue = sRegValue
        mvarbIsWrite = bIsWrite
    End Sub

    ''' <summary>
    ''' The base body returns the Integer default 0, which equals PROPERTY_LONGTYPE.
    ''' </summary>
    Overridable Function GetCsType() As Integer
    End Function

    Overridable Sub Dump()
    End Sub

#Region "Availability"
    Public Property Availability() As Integer
        Get
            Availability = mvarAvailability
        End Get
        Set(ByVal value As Integer)
            mvarAvailability = value
        End Set
    End Property
    Public Property IsWriteToReg() As Boolean
        Get
            Return mvarbIsWrite
        End Get
        Set(ByVal value As Boolean)
            mvarbIsWrite = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Integer setting; it is saved to the registry as text.
''' </summary>
Public Class cCsPropertyLong
    Inherits cCSProperty

    Private mvarCSPropertylong As Integer


    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' bIsWrite defaults to True here, unlike the base's parameterless constructor.
    ''' </summary>
    Sub New(ByVal sRegKey As String, ByVal sRegValue As String, ByVal sRegValueData As String, Optional ByVal bIsWrite As Boolean = True)
        MyBase.New(sRegKey, sRegValue, sRegValueData, bIsWrite)
    End Sub

    Sub New(ByVal sRegKey As String, ByVal sRegValue As String, Optional ByVal bIsWrite As Boolean = True)
        MyBase.New(sRegKey, sRegValue, bIsWrite)
    End Sub

    ''' <summary>
    ''' Saves the value as its decimal text, e.g. 7 becomes "7", and only when the write flag is
    ''' set.
    ''' </summary>
    Public Overrides Sub SavePropInReg()

        If mvarbIsWrite Then
            MyBase.SaveReg(CStr(mvarCSPropertylong))
        End If

    End Sub


    Public Property Value() As Integer
        Get
            Value = mvarCSPropertylong
        End Get
        Set(ByVal Value As Integer)
            mvarCSPropertylong = Value
        End Set
    End Property

    Public Overrides Function GetCsType() As Integer
        Return cCSProperty.PROPERTY_LONGTYPE
    End Function

    Public Overrides Sub Dump()
        System.Console.WriteLine("Value {0}, Availability :{1}", mvarCSPropertylong, mvarAvailability)
    End Sub

End Class

''' <summary>
''' String setting whose value goes to the registry unchanged.
''' </summary>
Public Class cCSpropertyString
    Inherits cCSProperty

    Private mvarCSPropertyString As String

    Sub New(ByVal sRegKey As String, ByVal sRegValue As String, ByVal sRegValueData As String, Optional ByVal bIsWrite As Boolean = True)
        MyBase.New(sRegKey, sRegValue, sRegValueData, bIsWrite)
    End Sub

    Sub New(ByVal sRegKey As String, ByVal sRegValue As String, Optional ByVal bIsWrite As Boolean = True)
        MyBase.New(sRegKey, sRegValue, bIsWrite)
    End Sub
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' When Value was never set it is Nothing, and the save writes nothing because SaveReg swallows
    ''' the resulting exception.
    ''' </summary>
    Public Overrides Sub SavePropInReg()
        If mvarbIsWrite Then
            MyBase.SaveReg(mvarCSPropertyString)
        End If

    End Sub

    Public Property Value() As String
        Get
            Value = mvarCSPropertyString
        End Get
        Set(ByVal Value As String)
            mvarCSPropertyString = Value
        End Set
    End Property

    Public Overrides Function GetCsType() As Integer
        Return cCSProperty.PROPERTY_STRINGTYPE
    End Function

    Public Overrides Sub Dump()
        System.Console.WriteLine("Value {0}, Availability :{1}", mvarCSPropertyString, mvarAvailability)
    End Sub


End Class
