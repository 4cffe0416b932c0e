''' <summary>
''' Each string below is the exact name a value is stored under. Changing one leaves values already
''' saved under the old name unread. Module members are shared and usable unqualified anywhere in
''' drariFen.
''' </summary>
Module modAocCs

    ' CS settings
    '------------
    Public Const CS_AOC_AOCPHONE_SETTINGS_KEY As String = "Software\Lormevan\4902\AOCPhone\Settings"

    Public Const CONFIG_CS_USE_KEY As String = "CSUse"                          ' use Cs
    Public Const CONFIG_CS_LOGIN_KEY As String = "CSLogin"                      ' CS login
    Public Const CONFIG_CS_MBPKEY_KEY As String = "MBPKEY"                      ' CS MBPKEY
    ''' <summary>
    ''' The stored name differs from the constant name, so search stored data for the string, not
    ''' the constant.
    ''' </summary>
    Public Const CONFIG_CS_CHECK_MBPKEY_KEY As String = "RMBKEY"                ' CS Check MBPKEY
    Public Const CONFIG_CS_IP_ADDRESS As String = "CSIpAddress"                 ' CS ip @
    Public Const CONFIG_CS_PORT As String = "CSPort"                            ' CS port
    Public Const CONFIG_CS_TIMEOUT As String = "CSTimeOut"                      ' CS time out
    Public Const CONFIG_CS_NOTIF_MAIL_ADDRESS As String = "CSNotifMailAddress"  ' CS notif mail address
    Public Const CONFIG_CS_NOTIF_FLAG As String = "CSNotifFlag"                 ' CS notification
    Public Const CONFIG_CS_HTTPS As String = "CSHttps"                          ' https option
    Public Const CONFIG_CS_SUPERVISION_PORT As String = "CSSupervPort"
    ''' <summary>
    ''' Unlike the other ports here, this default is a Long, so it needs converting wherever it
    ''' meets the string port values.
    ''' </summary>
    Public Const DEFAULT_CS_SUPERVPORT_VALUE As Long = 8894
    ''' <summary>
    ''' Ports are kept as strings. 443 and 80 are the standard ports for the schemes
    ''' DEFAULT_CS_HTTPS and DEFAULT_CS_HTTP.
    ''' </summary>
    Public Const DEFAULT_CS_HTTPS_PORT As String = "443"                        ' defaukt CS port
    Public Const DEFAULT_CS_HTTP_PORT As String = "80"                          ' defaukt CS port

    ''' <summary>
    ''' These are three separate fixed values, not a range.
    ''' </summary>
    Public Const DEFAULT_CS_HTTPS_PORT_ALTERNATE As String = "30443"    ' alternate port
    Public Const DEFAULT_CS_HTTPS_PORT_ALTERNATE1 As String = "10443"   ' alternate port
    Public Const DEFAULT_CS_HTTPS_PORT_ALTERNATE2 As String = "50443"   ' alternate port
    Public Const DEFAULT_CS_HTTP As String = "http"                     ' https option
    Public Const DEFAULT_CS_HTTPS As String = "https"                   ' https option

    Public Const CONFIG_CS_ONLINEUPDATE_URL_KEY As String = "CSOnlineUpdateURL"  ' CS online update
    'Global
    Public Const CONFIG_CS_GLOBAL_ONLINEUPDATE_ENABLED_KEY As String = "CSGlobOnlineUpdateEnabled"     ' CS is module enabled (Global)
    Public Const CONFIG_CS_GLOBAL_ONLINEUPDATE_BYUSER_KEY As String = "CSGlobOnlineUpdateByUser"   ' Can user modify settings (Global)
    Public Const CONFIG_CS_GLOBAL_VMAIL_NOTIF_OPTION As String = "CSGlobVMailNotificationOption"    ' Vmail notif globel option
    Public Const CONFIG_CS_VOIP_BOARD_ADDRESS As String = "CSVoIPBoardAddress"     ' VoIPBoardAddress
    ''' <summary>
    ''' These two value names use "Glog" while the global entries above use "Glob". Keep them as
    ''' written so existing values still match.
    ''' </summary>
    Public Const CONFIG_CS_GLOBAL_ONLINEUPDATE_CHECK As String = "CSGlogOnlineUpdateKey"       ' check for updates (Global)
    Public Const CONFIG_CS_GLOBAL_ONLINEUPDATE_AUTO As String = "CSGlogOnlineUpdateAuto"       ' auto get updates (Global)
    'User
    Public Const CONFIG_CS_USER_ONLINEUPDATE_ENABLED_KEY As String = "CSUserOnlineUpdateEnabled"      ' CS is module enabled (user)
    Public Const CONFIG_CS_USER_ONLINEUPDATE_BYUSER_KEY As String = "CSUserOnlineUpdateByUser"   ' Can user modify settings (user)
    Public Const CONFIG_CS_USER_ONLINEUPDATE_CHECK_KEY As String = "CSUserOnlineUpdateCheck"     ' check for updates (user)
    Public Const CONFIG_CS_USER_ONLINEUPDATE_AUTO_KEY As String = "CSUserOnlineUpdateAuto"     ' auto install updates (user)
    Public Const CONFIG_CS_USER_ONLINEUPDATE_TOBEUPDATED_KEY As String = "CSUserOnlineUpdateToBeUpdated" ' check for updates (user)
    Public Const CONFIG_ONLINEUPDATE_UPDATEDIR_KEY As String = "OnlineUpdateUpdateDir"
    Public Const CONFIG_ONLINEUPDATE_PROXY_KEY As String = "OnlineUpdateProxyIpAddr"
    Public Const CONFIG_ONLINEUPDATE_PROXY_PORT_KEY As String = "OnlineUpdateProxyPort"
    Public Const CONFIG_ONLINEUPDATE_USEDEFAULTPROXY_KEY As String = "OnlineUpdateUseDefaultProxy"
    Public Const CONFIG_ONLINEUPDATE_PROXY_REMIND_KEY As String = "OnlineUpdateProxyRemind"
    Public Const CONFIG_ONLINEUPDATE_PROXY_USER_KEY As String = "OnlineUpdateProxyUser"
    ''' <summary>
    ''' The string reads "MPD" while the constant name says MDP. Keep the string as is, since stored
    ''' values are found by it.
    ''' </summary>
    Public Const CONFIG_ONLINEUPDATE_PROXY_MDP_KEY As String = "OnlineUpdateProxyMPD"
    Public Const CONFIG_ONLINEUPDATE_MOREINFO_KEY As String = "OnlineUpdateMoreInfo"
    Public Const LANG_VALUE_KEY As String = "lang"
    Public Const CURRENT_EDN_VALUE_KEY As String = "CurrentEDN"

    Public Const CONFIG_CS_PBXRELEASE_KEY As String = "CSPBXRelease"            ' PBX release
    Public Const CONFIG_CS_CPUID_KEY As String = "CSCPUID"                      ' PBX CPUID
    ' customer data
    Public Const CONFIG_CS_CUSTOMER_NAME_KEY As String = "CSCustomerName"       ' customer name
    Public Const CONFIG_CS_CUSTOMER_ADDRESS As String = "CSCustomerAddress"     ' customer address
    Public Const CONFIG_CS_CUSTOMER_PERSON As String = "CSCustomerPerson"       ' customer person
    Public Const CONFIG_CS_CUSTOMER_PHONE As String = "CSCustomerPhone"         ' customer phone
    Public Const CONFIG_CS_CUSTOMER_FAX As String = "CSCustomerFax"             ' customer fax
    ' user data
    Public Const CONFIG_CS_USERNAME_KEY As String = "CSUserName"                ' user name
    Public Const CONFIG_CS_USERFIRSTNAME_KEY As String = "CSUserFirstName"      ' user firstbame
    Public Const CONFIG_CS_USER_SET_TYPE As String = "CSUserSetType"            ' user set type
    Public Const CONFIG_CS_USER_EMAIL_ADDRESS As String = "CSUserEmailAddress"  ' user email address
    ' PIM
    Public Const CONFIG_CS_USER_EMAIL_NOTIF_ADDRESS As String = "CSUserEmailNotifAddress"  ' user email notif address
    Public Const CONFIG_CS_USER_VMAIL_NOTIF_OPTION As String = "CSUserVmailNotifOption"    ' Vmail notif user option
    Public Const CONFIG_CS_USER_PIMPHONY_TYPE As String = "CSUserPIMphonyType"      ' PIMPHONY number type
    Public Const CONFIG_CS_USER_PIMPHONY_PROFIL As String = "CSUserPIMphonyProfil"  ' PIMPHONY profil
    Public Const CONFIG_CS_USER_PIMPHONY_TOPOLOGY As String = "CSUserPIMphonyTopology"  ' PIMPHONY topology code
    Public Const CONFIG_CS_USER_MAC_ADDRESS As String = "CSUserMacAddress"      ' user MAC address
    Public Const CONFIG_CS_USER_STATE As String = "CSUserState"                 ' User state ( remote or not )

    ''' <summary>
    ''' The flags are the strings "1" and "0", not numbers, so stored text is compared against these
    ''' constants.
    ''' </summary>
    Public Const CS_ENABLE_CS As String = "1"                                   ' indicate that CS is enabled
    Public Const CS_DISABLE_CS As String = "0"                                  ' indicate that CS is disabled

    ' online update
    Public Const ONLINEUPDATE_STATE_UPDATED As String = "CSOnlineUpdateUpdated"
    ' for register user
    Public Const REGISTERUSERFISRT As String = "RegisterUserFirst"      ' indicate that the user is registered first

    'Used to get last date of update
    Public Const CONFIG_ONLINEUPDATE_LASTUPDATE As String = "OnlineUpdateLastUpdate"
    Public Const CONFIG_ONLINEUPDATE_LASTUPDATEDISPLAY As String = "OnlineUpdateLastUpdateDisplay"

End Module
