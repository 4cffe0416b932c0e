' Runs the wizard's last step and the helpers its earlier steps use. SaveSettings copies the
' collected form fields, check boxes and combo text into the registry through oRegObj and
' SetRegValue, and sends the user profile to oCentralServices. It then either hands over to the
' main executable or asks for a restart. The other methods discover servers into txtIPAddress,
' enable the navigation buttons from text content, read TAPI dialing rules, open provider
' configuration, and pick an earlier EDN from the PreferredEDNs keys. GetTAPIRules sets tapi3Flag,
' which ConfigProvider then reads, and both create the shared objTapi only when it is Nothing.
Option Strict Off
Option Explicit On

Partial Friend Class frmWizard
	Inherits System.Windows.Forms.Form
	
	' Purpose: Saves all new settings in the registry, when finished button pressed.
	Public Sub SaveSettings()
		Dim lReturn As Integer
		Dim strCurrentID As String
		Dim strList As Collection
		Dim sPreviousCCC As String
		Dim sAppPath As String
		Dim moAocApp As AocCommon.Application
		Dim bIsFirstLaunch As Boolean
		Dim sAppName As String
		Dim sAppCompany As String
		Dim csPropEDN As cCSProperty
		Dim csPropPSPassword As cCSProperty
		Dim strStartMsg As String
		Dim strPortNumber As String
		Dim strMode As String
		Dim lPortNumber As Integer
		Dim strLastError As String
		Dim sPortName As String
		Dim sPortType As String
		
		' One Try covers the whole save. An exception stops every later write, keeps the writes
		' already made, is only traced and not rethrown, and skips the final IsWizConfigured mark.
		Try
			
			strList = New Collection
			
			' Permet de verifier si le CCC a l'objet provider doit etre redefini
			' Doit etre fait avant ecriture des donnees user
			oCentralServices.WriteGlobalInfoToReg()
			oCentralServices.WriteUserInfoToReg()
			
			sAppName = oRegObj.AppName
			sAppCompany = oRegObj.Company
			' Company is switched only for the next read and restored on the two lines after it;
			' every later oRegObj call relies on the saved AppName and Company.
			oRegObj.Company = "Microsoft"
			' The default "0" matters here: when the Locations key has no CurrentID, Val gives 0
			' and ConfigProvider runs just below.
			strCurrentID = CStr(oRegObj.GetSettingLongFromHKey(HKEY_LOCAL_MACHINE, "Windows", "CurrentVersion\Telephony\Locations", "CurrentID", "0"))
			oRegObj.AppName = sAppName
			oRegObj.Company = sAppCompany
			
			
			' On definit le provider a la premiere installation ou lorsque l'utilisateur  supprime la cle de registre ....Locations
			If Val(strCurrentID) = 0 Then
				ConfigProvider()
			End If
			If mvarCCC = "ThirdCSTALAN" Then
				' HKEY_CURRENT_USER is the same hive the copy below writes to. The machine-wide ProviderID is copied only when the user value is
				' blank, so an existing user value is never overwritten.
				sPreviousCCC = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Preference", "Permanent ProviderID", "")
				If Len(Trim(sPreviousCCC)) <= 0 Then
					sPreviousCCC = oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "4902", "Install", "Permanent ProviderID", "")
					If Len(Trim(sPreviousCCC)) > 0 Then
						Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Preference", "Permanent ProviderID", sPreviousCCC)
					End If
				End If
			End If
			
			' Add PIMserver within the Wizard
			If mvarPIMserverAdd <> "" Then
				' UseCentrallog is forced to "1" together with the server name, and neither value
				' is written when no PIMserver was entered.
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\PIMserver\Settings", "PIMserverName", mvarPIMserverAdd)
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\PIMserver\Settings", "UseCentrallog", "1")
			End If
			
			' Each LDAP value is written only when non-empty, so a blank wizard field leaves any
			' value already in the registry untouched.
			If mvarLdapHost <> "" Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\popup\ldap", "server", mvarLdapHost)
			End If
			If mvarLdapBase <> "" Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\popup\ldap", "base", mvarLdapBase)
			End If
			If mvarLdapPort <> "" Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\popup\ldap", "port", mvarLdapPort)
			End If
			If mvarLdapLogin <> "" Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\popup\ldap", "user", mvarLdapLogin)
			End If
			If mvarLdapPassword <> "" Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\popup\ldap", "passwd", mvarLdapPassword)
			End If
			If mvarLdapShowPath <> "" Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\popup\ldap", "ShowCommandPath", mvarLdapShowPath)
			End If
			If mvarLdapShowApplication <> "" Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\popup\ldap", "ShowCommandApplication", mvarLdapShowApplication)
			End If
			' advDialbyName is set only when host, base and port were all supplied in this run.
			' Values already in the registry do not count.
			If (mvarLdapHost <> "") And (mvarLdapBase <> "") And (mvarLdapPort <> "") Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\popup\ldap", "advDialbyName", "11")
			End If
			
			' Sauve le N° de port
			SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\Settings", "CSPort", PortNumberCombo.Text)
			' Sauve Mode https
			If ConnectionModeCheckBox.Checked Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\Settings", "CSHttps", "1")
				strMode = "1"
			Else
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\Settings", "CSHttps", "0")
				strMode = "0"
			End If
			' Determine Supervision port
			If Not ConnectionModeCheckBox.Checked Then
				' Val turns a missing or non-numeric value into 0, and 0 falls back to 8894. For
				' example, "abc" gives 0, then 8894, which is then tested.
				strPortNumber = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "CSSupervPort", "0")
				lPortNumber = CInt(Val(strPortNumber))
				If lPortNumber = 0 Then
					lPortNumber = 8894
				End If
				lReturn = oCentralServices.MyAocCS.TestConnectionParameters(lPortNumber, False, strLastError)
				' Results 0 and -101 both store the tested port and make strPortNumber match it.
				' Any other result stores "0", and strPortNumber keeps the string read from the
				' registry.
				If lReturn = 0 Then
					
					SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\Settings", "CSSupervPort", CStr(lPortNumber))
					strPortNumber = lPortNumber.ToString
				ElseIf lReturn = -101 Then 
					SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\Settings", "CSSupervPort", CStr(lPortNumber))
					strPortNumber = lPortNumber.ToString
				Else
					SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\Settings", "CSSupervPort", "0")
				End If
			Else
				' In HTTPS mode no test is run, and the supervision port is simply the main port
				' from the combo box.
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\Settings", "CSSupervPort", PortNumberCombo.Text)
				strPortNumber = PortNumberCombo.Text
			End If
			
			
			' Update user profile in CS
			If oCentralServices.Mode = cCentralServices.CS_NORMALMODE Then
				oCentralServices.MyUserProfil.Value = CInt(Val(mvarProfile))
				lReturn = oCentralServices.WriteUserProperties()
				If lReturn <> 0 Then
					ShowCSError(lReturn)
				End If
			End If
			
			' Update AOCPhone reg HIVE based on user profile
			' Note: Dial & Call are independant of AOCPhone preference, no more duplicate within other HIVE
			If Val(mvarProfile) = 2 Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\Settings", "PhoneMode", "2")
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\Profil\Team", "PhoneMode", "2")
			End If
			
			If Val(mvarProfile) = 3 Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\Settings", "PhoneMode", "3")
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\Profil\Operator", "PhoneMode", "3")
			End If
			
			SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\Install", "ProductProfil", mvarProfile)
			
			' Update CentralServices Privates Data
			myUseCS.SaveReg()
			
			' Update CSLogin
			csPropEDN = New cCSProperty("Software\Lormevan\4902\AOCPhone\Settings", "CSLogin", True)
			' CSLogin is saved on every run, even when the phone-set number is empty.
			csPropEDN.RegValueData = mvarPhoneSetNumber
			csPropEDN.SaveReg()
			
			csPropPSPassword = New cCSProperty("Software\Lormevan\4902\AOCPhone\Settings", "MBPKEY", True)
			' An empty password leaves MBPKEY as it is. A non-empty one is either saved or
			' deleted, depending on the remember flag.
			If Len(mvarPhoneSetPassword) > 0 Then
				If mvarbRememberPassword Then
					csPropPSPassword.RegValueData = mvarPhoneSetPassword
					csPropPSPassword.SaveReg()
				Else
					csPropPSPassword.DelReg()
				End If
			End If
			
			If mvarbIsPhoneSet Then
				' Phoneset - save EDN
				If Len(Trim(mvarPhoneSetNumber)) > 0 Then
					' The phone-set path passes False as the second argument of
					' UpdatePreferredEDNKeys, and does so only for ThirdCSTALAN. The VoIP path
					' below always passes True.
					If mvarCCC = "ThirdCSTALAN" Then
						UpdatePreferredEDNKeys(mvarPhoneSetNumber, False)
					End If
					Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\DrariFen", "Settings", "EdnSet", mvarPhoneSetNumber)
					
					Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "CurrentEDN", mvarPhoneSetNumber)
					Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Preference", "Preferred Line", LORMEVAN_PHONE_ID & mvarPhoneSetNumber)
				End If
				' ExtHandsetvisible is set to "0" for a phone set even when no number was entered.
				Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Settings", "ExtHandsetvisible", "0") 'No ext HS
			Else
				' VoIP Call Server
				If Len(Trim(mvarIPLANAdd)) > 0 Then
					SaveVoipIpAdrToReg(mvarIPLANAdd)
				End If
				' Sauvegarde Numero IP-EDN
				If Len(Trim(mvarIP_EDN)) > 0 Then
					UpdatePreferredEDNKeys(mvarIP_EDN, True)
					UpdateProviderIPEDN(mvarIP_EDN)
					Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\DrariFen", "Settings", "EdnIP", mvarIP_EDN)
					
					Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Preference", "Preferred Line", LORMEVAN_PHONE_ID & mvarIP_EDN)
					Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "CurrentEDN", mvarIP_EDN)
					Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Settings", "ExtHandsetvisible", "1")
					
					' The AbersOff provider key is deleted in normal central-services mode and
					' created in any other mode.
					If oCentralServices.Mode = cCentralServices.CS_NORMALMODE Then
						Call RegDeleteOldKey(HKEY_CURRENT_USER, REG_KEY_IP_PROVIDER, REG_KEY_IP_ABERS_OFF)
					Else
						Call CreateNewKey(HKEY_CURRENT_USER, "Software\Lormevan\TSpi_CSTA\Provider\AbersOff")
					End If
				End If
				' Test Ext Handset (France uniquement) and save property
				MyHandSet = New audibitlib.HandSet
				Dim strExtHandsetPortName As String = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Settings", "ExtHandSetPort", "")
				Dim bCommHandSet As Boolean
				Dim indice As Integer
				' A stored port name starting with "COM" widens the scan below to every device
				' index.
				If Mid(strExtHandsetPortName, 1, 3) = "COM" Then
					bCommHandSet = True
				Else
					bCommHandSet = False
				End If
				sPortName = "GAME"
				sPortType = ""
				For indice = (MyHandSet.NbPortDevice - 1) To 0 Step -1
					' Dans le cas ou un handset comm est installé on ne veut détecter
					' que les 3 premiers port de la cale audio
					If (indice <= (MyHandSet.NbPortDevice - 4)) And (Not bCommHandSet) Then
						Exit For
					End If
					' The first installed device found from the top wins. When none is installed,
					' no ExtHandSet value is written.
					If MyHandSet.Installed(indice) Then
						sPortName = MyHandSet.NamePortDevice(indice)
						Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Settings", "ExtHandSetPort", sPortName)
						If MyHandSet.NamePortDevice(indice) = "USB" Then
							' Only a USB port takes its type from NamePortDevice(100). Any other
							' port writes an empty ExtHandSetType, which clears the stored value.
							sPortType = MyHandSet.NamePortDevice(100)
						End If
						Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Settings", "ExtHandSetType", sPortType)
						Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Settings", "ExtHandSet", "1")
						Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Settings", "ExtHandSetUSB", MyHandSet.USBDeviceType)
						Exit For
					End If
				Next indice
				MyHandSet = Nothing
				
				fillAudioFile()
			End If
			
			strList = Nothing
			' CSTA Server
			If Len(Trim(mvarCSTAIPAdd)) > 0 Then
				SaveCstaIpAdrToReg(mvarCSTAIPAdd)
			End If
			
			
			' The wait cursor is shown only when no ini file exists, and it is reset later under
			' the same condition.
			If Not mvarbFileIniExist Then
				Cursor = System.Windows.Forms.Cursors.WaitCursor
			End If
			
			' strIPAddress must hold at least two entries. Index 0 goes to LAN_IP and index 1 to
			' WAN_IP on every run.
			SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\EasySwitching", "LAN_IP", strIPAddress(0))
			
			SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\EasySwitching", "WAN_IP", strIPAddress(1))
			
			If chkEasyLocationSwitch.Checked Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\EasySwitching", "Active", "1")
			Else
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\EasySwitching", "Active", "0")
			End If
			
			' IPAddressSelection 0 writes only the LAN_ trio and any other value writes only the
			' WAN_ trio. The side not selected keeps its earlier port, secure flag and event port.
			If IPAddressSelection = 0 Then
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\EasySwitching", "LAN_Port", PortNumberCombo.Text)
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\EasySwitching", "LAN_Secure", strMode)
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\EasySwitching", "LAN_EventPort", strPortNumber)
			Else
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\EasySwitching", "WAN_Port", PortNumberCombo.Text)
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\EasySwitching", "WAN_Secure", strMode)
				SetRegValue(HKEY_CURRENT_USER, "Software\Lormevan\4902\AOCPhone\EasySwitching", "WAN_EventPort", strPortNumber)
			End If
			
			' The Application object is created only to apply the two startup check boxes and is
			' released at once.
			moAocApp = New AocCommon.Application
			moAocApp.SetStartupOptions(chkLaunchAtPCStartup.Checked, chkLaunchMinimized.Checked)
			moAocApp = Nothing
			
			If PreferredLineExist() Then
				' The default CStr(False) gives "False", and Val("False") is 0, so a missing key
				' makes bIsFirstLaunch False. A stored "-1" makes it True, meaning the wizard had
				' already been configured.
				bIsFirstLaunch = Not (Val(Trim(oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902", "Install", "IsWizConfigured", CStr(False)))) = 0)
				
				' On the first configuration the CCC is recorded and the form is hidden before
				' registration. If the executable exists, Shell starts it and End terminates this
				' process at once, so the cursor reset and the final write never run.
				If Not bIsFirstLaunch Then
					oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902", "Install", "IsWizConfigured", CStr(-1))
					oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902", "Install", "CCC", mvarCCC)
					sAppPath = AppPath() & "\aocphone.exe"
					Me.Visible = False
					Call launchRegisterUser()
					If System.IO.File.Exists(sAppPath) Then
						Shell(sAppPath, AppWinStyle.NormalFocus)
						End
					End If
				End If
			Else
				' Without a preferred line the user is told to restart. %0 in the localized text
				' is replaced by the short product name.
				strStartMsg = localize.ReplaceHolders(mvarResObj.GetString("#01044#%0 cannot work properly until you restart your computer."), New Object() {mCustom.strPIMphonyShortName})
				MsgBox(strStartMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
			End If
			
			If Not mvarbFileIniExist Then
				Cursor = System.Windows.Forms.Cursors.Default
			End If
			
			' Every path that reaches this point marks the wizard as configured, including the one
			' with no preferred line.
			oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902", "Install", "IsWizConfigured", CStr(-1))
			
		Catch excep As System.Exception
			Trace.WriteLine("SaveSettings failed: " & excep.Message)
		End Try
	End Sub
	
	' Purpose: Sets command buttons txtControl value.
	Private Sub SetCmdNavByTxtControl(ByVal txt As String)
		Dim strControl As String
		
		strControl = Trim(txt)
		
		If Len(strControl) > 0 Then
			cmdNavNext.Enabled = True
			If mvarbIsWizConfigured And mnCurStep <> 11 And mnCurStep <> STEP_IP And mnCurStep <> STEP_INTRO Then
				cmdNavFinish.Enabled = True
			End If
		Else
			' When the wizard is not yet configured, empty text leaves Finish in whatever state it
			' was already in.
			If mvarbIsWizConfigured Then
				cmdNavFinish.Enabled = False
			End If
			cmdNavNext.Enabled = False
		End If
	End Sub
	
	Private Sub IPadd_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Changes in the IP combo box drive the Next and Finish buttons through the shared text
		' rule.
		SetCmdNavByTxtControl(txtIPAddress.Text)
	End Sub
	
	Private Function SelectIPMainBoardAddress() As String
		Dim ObjAutoDiscover As detecsrvlib.FindSrv
		Dim IPMainBoardOnListCount As Short
		Dim sIPDiscovered As String
		Dim IPMainBoardOnNetwork As Short
		Dim lReturn As Integer
		
		' The function's own result is String.Empty on every path. Discovered addresses reach the
		' rest of the form only through txtIPAddress.
		SelectIPMainBoardAddress = String.Empty
		gbIsVOIP = False
		' Resume Next lets any failing discovery call fall through to the next statement, so
		' gbIsVOIP still ends up True.
		On Error Resume Next
		ObjAutoDiscover = New detecsrvlib.FindSrv
		
		If ObjAutoDiscover.Initialize() = 0 Then
			lReturn = ObjAutoDiscover.DiscoverSrvAddress(2)
			If lReturn = 0 Then
				IPMainBoardOnNetwork = ObjAutoDiscover.Discover_Count
				If IPMainBoardOnNetwork > 0 Then
					' clear list
					txtIPAddress.Items.Clear()
					sIPDiscovered = ObjAutoDiscover.Discover_FirstSrvAddress
					
					txtIPAddress.Items.Add(sIPDiscovered)
					If IPMainBoardOnNetwork > 1 Then
						' The list is capped at ten entries. For example, 14 servers give the
						' first address plus Next calls for 2 through 10.
						If IPMainBoardOnNetwork > 10 Then
							IPMainBoardOnNetwork = 10
						End If
						For IPMainBoardOnListCount = 2 To IPMainBoardOnNetwork
							' get list
							sIPDiscovered = ObjAutoDiscover.Discover_NextSrvAddress
							txtIPAddress.Items.Add(sIPDiscovered)
						Next IPMainBoardOnListCount
					End If
					Cursor = System.Windows.Forms.Cursors.Default
				Else
					SelectIPMainBoardAddress = String.Empty
				End If
			Else
				SelectIPMainBoardAddress = String.Empty
			End If
		Else
			SelectIPMainBoardAddress = String.Empty
		End If
		Cursor = System.Windows.Forms.Cursors.Default
		gbIsVOIP = True
		ObjAutoDiscover = Nothing
		' The first list entry becomes the shown text. If the list is empty, Resume Next skips
		' this assignment and the text stays as it was.
		txtIPAddress.Text = CStr(txtIPAddress.Items(0))
	End Function
	
	''' <summary>
	''' Returns the number from the current preferred line, or empty when that number equals
	''' sNewEdn. It is also empty when an IP EDN is being set and the old line has an IPKey.
	''' Example: preferred "1234", new "5678", old line has an IPKey, bNewIPKey True gives "". With
	''' bNewIPKey False it gives "1234".
	''' </summary>
	Private Function GetLastEdnUsed(ByVal lHive As Integer, ByVal sNewEdn As String, ByVal bNewIPKey As Boolean) As String
		Dim strPreferredLineValue As String
		Dim strIPKeyValue As String
		Dim lReturn As String
		
		lReturn = String.Empty
		On Error GoTo PROC_ERR
		
		' The preferred line is always read from the current-user hive, while the IPKey lookup
		' uses the hive passed in as lHive.
		strPreferredLineValue = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Preference", "Preferred Line", "")
		'Store only the phone number.
		strPreferredLineValue = getNumberFromPreferredLine(strPreferredLineValue)
		
		' if the last line was not the EDN-IP then save the line
		If strPreferredLineValue <> sNewEdn Then
			strIPKeyValue = oRegObj.GetSettingFromHKey(lHive, "TSpi_CSTA\PreferredEDNs", strPreferredLineValue, "IPKey", "")
			
			'  but if the last EDN was MAIN then hold on it again
			
			If Len(Trim(strIPKeyValue)) > 0 And bNewIPKey Then
				lReturn = String.Empty
			Else
				lReturn = strPreferredLineValue
				
			End If
		Else
			lReturn = String.Empty
		End If
PROC_EXIT: 
		GetLastEdnUsed = lReturn
		Exit Function
PROC_ERR: 
		' lReturn was set before the handler, so an error is logged and the function returns
		' empty.
		LogError("frmWizard.GetLastEdnUsed")
		Resume PROC_EXIT
	End Function
	
	
	''' <summary>
	''' Walks the PreferredEDNs subkeys that GetSubKeys puts into col2, in collection order starting
	''' at 1. It returns the first one without an IPKey when bNewIPKey is True, or simply the first
	''' one when it is False. It returns empty when no subkey qualifies or GetSubKeys fails.
	''' </summary>
	Private Function GetLastLastEdnUsed(ByVal lHive As Integer, ByVal sNewEdn As String, ByVal bNewIPKey As Boolean) As String
		Dim i As Short
		Dim col2 As Collection
		Dim sEdnStr As String
		Dim strPreferredLineValue As String
		Dim strIPKeyValue As String
		Dim lReturn As String
		
		lReturn = String.Empty
		col2 = New Collection
		On Error GoTo PROC_ERR
		
		strPreferredLineValue = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Preference", "Preferred Line", "")
		'Store only the phone number.
		strPreferredLineValue = getNumberFromPreferredLine(strPreferredLineValue)
		' if the last line was not the EDN-IP then save the line
		If GetSubKeys(lHive, "Software\Lormevan\TSpi_CSTA\PreferredEDNs", col2, strPreferredLineValue, sNewEdn) Then
			For i = 1 To col2.Count
				sEdnStr = CStr(col2.Item(i))
				strIPKeyValue = oRegObj.GetSettingFromHKey(lHive, "TSpi_CSTA\PreferredEDNs", sEdnStr, "IPKey", "")
				
				'  but if the last EDN was MAIN then hold on it again
				
				If Len(Trim(strIPKeyValue)) > 0 And bNewIPKey Then
					lReturn = String.Empty
				Else
					lReturn = sEdnStr
					Exit For
				End If
			Next 
		End If
PROC_EXIT: 
		GetLastLastEdnUsed = lReturn
		Exit Function
PROC_ERR: 
		LogError("frmWizard.GetLastLastEdnUsed")
		Resume PROC_EXIT
	End Function
	
	Private Function GetTAPIRules() As Integer
		Dim viewLocation As tapi3lib.ITLocationInfo
		Dim lReturn As Integer
		Dim oAddressTranslation As tapi3lib.ITAddressTranslation
		Dim COMErr As System.Runtime.InteropServices.COMException
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' 32 stays the result unless one of the two branches completes, and 0 marks success.
		lReturn = 32
		
		If objTapi Is Nothing Then
			objTapi = New tapi3lib.TAPI
			objTapi.Initialize()
		End If
		
		Try
			'Test if Tapi 2 or 3
			tapi3Flag = False
			
			Try
				' This cast is the probe: if the first address or location cannot be read as the
				' tapi3lib interfaces, tapi3Flag becomes True and the ACTTLLib branch is used.
				oAddressTranslation = CType(objTapi.Addresses(1), tapi3lib.ITAddressTranslation)
				viewLocation = CType(oAddressTranslation.Locations(1), tapi3lib.ITLocationInfo)
			Catch excep As System.Exception
				SubMain.OutputDebugString("frmWizard - GetTAPIRules: tapi3Flag = True")
				tapi3Flag = True
			End Try
			
			If tapi3Flag = False Then ' TAPI 3
				' Keep Area Code Datas before Provider File is erased
				mvarAreaCode = viewLocation.CityCode
				mvarCountry = CStr(viewLocation.CountryCode)
				mvarOutsideAccess = viewLocation.LocalAccessCode
				mvarLongDistanceAccess = viewLocation.LongDistanceAccessCode
				lReturn = 0
			Else 'TAPI 2
				
				' The ExtensionItem supplies the same four dialing values as the location object,
				' so both branches fill the same mvar fields.
				aocWzObjExt = New ACTTLLib.ExtensionItem
				If Not (aocWzObjExt Is Nothing) Then
					mvarAreaCode = aocWzObjExt.TelephonyAreaCode
					mvarCountry = CStr(aocWzObjExt.TelephonyCountryCode)
					mvarOutsideAccess = aocWzObjExt.TelephonyOutsideAccess
					mvarLongDistanceAccess = aocWzObjExt.TelephonylongDistanceAccess
					aocWzObjExt = Nothing
					lReturn = 0
				End If
			End If
		Catch COMErr
			Call LogError("frmWizard.GetTAPIRules")
		Finally
		End Try
		Me.Cursor = System.Windows.Forms.Cursors.Default
		GetTAPIRules = lReturn
	End Function
	
	
	Private Function ConfigProvider() As Integer
		Dim oAddressTranslation As tapi3lib.ITAddressTranslation
		Dim COMErr As System.Runtime.InteropServices.COMException
		Dim lReturn As Integer
		
		lReturn = 32
		
		If objTapi Is Nothing Then
			objTapi = New tapi3lib.TAPI
			objTapi.Initialize()
		End If
		
		'Test if Tapi 2 or 3
		Try
			
			' tapi3Flag comes from the last GetTAPIRules call, so the probe there decides which
			' configuration path runs here.
			If tapi3Flag = False Then 'TAPI 3
				oAddressTranslation = CType(objTapi.Addresses(1), tapi3lib.ITAddressTranslation)
				' On the tapi3lib path the first address opens the translate dialog.
				oAddressTranslation.TranslateDialog(0, "")
				lReturn = 0
			Else 'TAPI 2
				aocWzObjAct = New ACTTLLib.ACT
				If Not (aocWzObjAct Is Nothing) Then
					aocWzObjAct.Initialize()
					' After ProviderConfig, GetTAPIRules rereads the location into the mvar fields
					' and also resets tapi3Flag.
					aocWzObjAct.ProviderConfig(0)
					
					' Execute the tapi configuration
					GetTAPIRules() 'Get the current location
					aocWzObjAct = Nothing
					lReturn = 0
				End If
			End If
		Catch COMErr
			Call LogError("frmWizard.ConfigProvider")
		Finally
		End Try
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		' Returns 0 on success and 32 otherwise. SaveSettings calls this without checking the
		' result.
		ConfigProvider = lReturn
	End Function
	
	Private Sub IPadd_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtIPAddress.Enter
		
		' Selects all of the combo text when the field is entered, so typing replaces the previous
		' address.
		SelectCtrlxCombo(txtIPAddress)
		
	End Sub
	
	''Purpose: Used to select the current TextBox text (text1, text2).
	''         Called by, TextBox Enter Event
	''         and by mail name function with variable ctrl (text1, text2) instead of new variable.
	Public Sub SelectCtrlxText(ByRef ctrl As System.Windows.Forms.TextBox)
		ctrl.SelectionStart = 0
		' The selection starts at 0 and covers the full text length. Empty text gives a length of
		' 0.
		ctrl.SelectionLength = Len(ctrl.Text)
	End Sub
	
	' Purpose: Used to select the current TextBox text (text1, text2).
	'         Called by, TextBox Enter Event
	'         and by mail name function with variable ctrl (text1, text2) instead of new variable.
	Public Sub SelectCtrlxCombo(ByRef ctrl As System.Windows.Forms.ComboBox)
		ctrl.SelectionStart = 0
		ctrl.SelectionLength = Len(ctrl.Text)
	End Sub
	' Called by:  SaveSettings
	Private Sub SaveCstaIpAdrToReg(ByRef strIPAddess As String)
		' Any failed write jumps straight to the exit. In admin mode, a failed machine-hive write
		' therefore also skips the CSIpAddress write.
		On Error GoTo PROC_EXIT
		
		' SwitchName goes to the machine hive in admin mode and to the user hive otherwise.
		' CSIpAddress always goes to the user hive.
		If bAdminMode Then
			Call oRegObj.SaveSettingToHKey(HKEY_LOCAL_MACHINE, "TSpi_CSTA", "", "SwitchName", strIPAddess)
		Else
			Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "TSpi_CSTA", "", "SwitchName", strIPAddess)
		End If
		Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "CSIpAddress", strIPAddess)
		
PROC_EXIT: 
	End Sub
	Private Sub SaveVoipIpAdrToReg(ByRef strIPAddess As String)
		On Error GoTo PROC_EXIT
		
		
		' The VoIP address goes under the Provider subkey, in the machine hive for admin mode and
		' otherwise in the user hive. A failure exits silently through PROC_EXIT.
		If bAdminMode Then
			Call oRegObj.SaveSettingToHKey(HKEY_LOCAL_MACHINE, "TSpi_CSTA", "Provider", "IpAddress", strIPAddess)
		Else
			Call oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "TSpi_CSTA", "Provider", "IpAddress", strIPAddess)
		End If
PROC_EXIT: 
	End Sub
End Class
