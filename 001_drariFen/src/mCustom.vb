Option Strict Off
Option Explicit On
Module mCustom
	
	'This module manages customization
	'10/07/2000
	
	Private Const MODULE_NAME As String = "mCustom."
	
	Public Const CUSTOM_PIMPHONY_ICON_FILE_NAME As String = "appli.ico"
	Public Const CUSTOM_PIMPHONY_SPLASH_IMAGE_FILE_NAME As String = "ecran.bmp"
	Public Const CUSTOM_PIMPHONY_ABOUT_IMAGE_FILE_NAME As String = "AWindow.bmp"
	
	Public Const CUSTOM_PIMPHONY_CONFIG_ICON_FILE_NAME As String = "config.ico"
	Public Const CUSTOM_PIMPHONY_CONFIG_IMAGE_FILE_NAME As String = "AWindow.bmp"
	
	
	Private Const STR_SECTION_PIMPHONY_CUSTOMIZATION As String = "Install"
	''' <summary>
	''' These are the registry value names that CustomizationRead reads under the Install key, one
	''' for each public string below.
	''' </summary>
	Private Const STR_KEY_PIMPHONY_CompleteName As String = "4902Name"
	Private Const STR_KEY_PIMPHONY_EditionName As String = "4902ExtName"
	Private Const STR_KEY_PIMPHONY_ShortName As String = "4902ShortName"
	Private Const STR_KEY_PIMPHONY_BasicName As String = "BasicName"
	Private Const STR_KEY_PIMPHONY_ProName As String = "ProName"
	Private Const STR_KEY_PIMPHONY_TeamName As String = "TeamName"
	Private Const STR_KEY_PIMPHONY_OperatorName As String = "OperatorName"
	Private Const STR_KEY_PIMPHONY_Copyright As String = "Copyright"
	
	''' <summary>
	''' A default is used when the registry value is missing or blank. The edition name defaults to
	''' an empty string.
	''' </summary>
	Private Const STR_DEFAULT_PIMPHONY_CompleteName As String = "Lormevan PIMphony"
	Private Const STR_DEFAULT_PIMPHONY_EditionName As String = ""
	Private Const STR_DEFAULT_PIMPHONY_ShortName As String = "PIMphony"
	Private Const STR_DEFAULT_PIMPHONY_BasicName As String = "Basic"
	Private Const STR_DEFAULT_PIMPHONY_ProName As String = "Pro"
	Private Const STR_DEFAULT_PIMPHONY_TeamName As String = "Team"
	Private Const STR_DEFAULT_PIMphony_OperatorName As String = "Operator"
	Private Const STR_DEFAULT_PIMPHONY_Copyright As String = "Copyright © 1998-2002 Lormevan"
	
	''' <summary>
	''' Public state filled by CustomizationRead. Until it has run, every one of these strings is
	''' Nothing.
	''' </summary>
	Public strPIMphonyCompleteName As String
	Public strPIMphonyEditionName As String
	Public strPIMphonyShortName As String
	Public strPIMphonyBasicName As String
	Public strPIMphonyProName As String
	Public strPIMphonyTeamName As String
	Public strPIMPhonyOperatorName As String
	Public strPIMphonyCopyright As String
	
	Public Sub CustomizationRead()
		
		Dim strCustomLine As String
		
		' After a failing statement, execution continues with the next one instead of aborting the
		' remaining reads.
		On Error Resume Next
		'Init.
		strPIMphonyCompleteName = STR_DEFAULT_PIMPHONY_CompleteName
		strPIMphonyEditionName = STR_DEFAULT_PIMPHONY_EditionName
		strPIMphonyShortName = STR_DEFAULT_PIMPHONY_ShortName
		strPIMphonyBasicName = STR_DEFAULT_PIMPHONY_BasicName
		strPIMphonyProName = STR_DEFAULT_PIMPHONY_ProName
		strPIMphonyTeamName = STR_DEFAULT_PIMPHONY_TeamName
		strPIMPhonyOperatorName = STR_DEFAULT_PIMphony_OperatorName
		strPIMphonyCopyright = STR_DEFAULT_PIMPHONY_Copyright
		
		'Read complete name
		strCustomLine = Trim(mLibApi32.GetKeyValue(mLibApi32.HKEY_LOCAL_MACHINE, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\Install", STR_KEY_PIMPHONY_CompleteName))
		' Len returns a number that serves as the condition, so any non-zero length counts as
		' true. A value of only spaces is empty after Trim and keeps the default.
		If Len(strCustomLine) Then
			strPIMphonyCompleteName = strCustomLine
		End If
		strCustomLine = Trim(mLibApi32.GetKeyValue(mLibApi32.HKEY_LOCAL_MACHINE, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\Install", STR_KEY_PIMPHONY_EditionName))
		If Len(strCustomLine) Then
			strPIMphonyEditionName = strCustomLine
		End If
		
		strCustomLine = Trim(mLibApi32.GetKeyValue(mLibApi32.HKEY_LOCAL_MACHINE, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\Install", STR_KEY_PIMPHONY_ShortName))
		If Len(strCustomLine) Then
			strPIMphonyShortName = strCustomLine
		End If
		strCustomLine = Trim(mLibApi32.GetKeyValue(mLibApi32.HKEY_LOCAL_MACHINE, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\Install", STR_KEY_PIMPHONY_BasicName))
		If Len(strCustomLine) Then
			strPIMphonyBasicName = strCustomLine
		End If
		
		strCustomLine = Trim(mLibApi32.GetKeyValue(mLibApi32.HKEY_LOCAL_MACHINE, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\Install", STR_KEY_PIMPHONY_ProName))
		If Len(strCustomLine) Then
			strPIMphonyProName = strCustomLine
		End If
		strCustomLine = Trim(mLibApi32.GetKeyValue(mLibApi32.HKEY_LOCAL_MACHINE, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\Install", STR_KEY_PIMPHONY_TeamName))
		If Len(strCustomLine) Then
			strPIMphonyTeamName = strCustomLine
		End If
		strCustomLine = Trim(mLibApi32.GetKeyValue(mLibApi32.HKEY_LOCAL_MACHINE, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\Install", STR_KEY_PIMPHONY_OperatorName))
		If Len(strCustomLine) Then
			strPIMPhonyOperatorName = strCustomLine
		End If
		
		strCustomLine = Trim(mLibApi32.GetKeyValue(mLibApi32.HKEY_LOCAL_MACHINE, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\Install", STR_KEY_PIMPHONY_Copyright))
		If Len(strCustomLine) Then
			strPIMphonyCopyright = strCustomLine
		End If
		
	End Sub
End Module
