Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO.Directory
Imports Microsoft.Win32
Imports System.Diagnostics

Partial Friend Class frmWizard
	Inherits System.Windows.Forms.Form
	
	'returns true for admin, else will return false
	Private Function IsUserAdmin(ByVal hKey As Integer, ByVal AppName As String, ByVal Section As String) As Boolean
		' An hKey of 0 counts as admin without a registry check.
		If hKey = 0 Then
			IsUserAdmin = True
		Else
			IsUserAdmin = oRegObj.IsUserAdmin(hKey, AppName, Section)
		End If
	End Function
	
	
	'purpose:    ask CS for data. If there is data then returns zero
	'return:
	'0        if IPAdd data in CS is OK
	'1        if MSGBOX("Error during reading data from Central Services" )
	'2        if phone is not OTC
	'3        if need to wait for loginCS
	'4        if phone is not a Ttiphony extension and must be config by the wizard
	'5        if phone is not recognize as OTC/OTS in PIMphony
	'6        in case that phoen is OTC/OTS in PIMphony but TAPI is not configured
	'7        if pimphony is OTC/OTS in PIMphony and TAPI is configured
	Private Function SetInfoByCS() As Integer
		Dim RetVal As Integer
		Dim CSReturn As Integer
		Dim aCSGlobalProperty As cCSpropertyString
		' RetVal starts at 5, so an error that reaches WError before any branch sets it still
		' returns 5.
		RetVal = 5
		On Error GoTo WError
		' A new cCentralServices replaces any earlier one, so no mode or session carries over from
		' a previous attempt.
		oCentralServices = Nothing
		oCentralServices = New cCentralServices
		CSReturn = oCentralServices.InitConnection(mvarCSTAIPAdd, PortNumberCombo.Text, cCentralServices.CS_DEFAULTTIMEOUT, ConnectionModeCheckBox.Checked)
		If CSReturn = 0 Then
			oCentralServices.Mode = cCentralServices.CS_NORMALMODE
			CSReturn = oCentralServices.IsOnOTS
			If (CSReturn <> 0) Then
				' These three codes are not treated as errors. They switch to graduated mode, and
				' the function returns 2 further down. Any other nonzero code shows an error and
				' returns 1.
				If (CSReturn <> -38) And (CSReturn <> -103) And (CSReturn <> -101) Then
					'Phone is not OTS , show error and quit
					ShowCSError(CSReturn)
					RetVal = 1
				Else
					'Phone is not OTC
					oCentralServices.Mode = cCentralServices.CS_GRADUATEDMODE
				End If
			Else
				' Without a session id from an earlier login, nothing can be read yet, so 3 is
				' returned before any property request.
				If gsAocCSSessionId Is Nothing Then
					'in case that AOC started before Pimhpony
					RetVal = 3
					SetInfoByCS = RetVal
					Exit Function
				Else
					RetVal = UseCSSession
					' A rejected session ends as a missing one: the user logs in at the phone step.
					If RetVal = 3 Then
						SetInfoByCS = RetVal
						Exit Function
					End If
				End If
			End If
		Else
			ShowCSError(CSReturn)
			SetInfoByCS = 1
			Exit Function
		End If
		' Only 1 stops here; 3 has returned above. The codes 4 and 5 from UseCSSession go on to the property reads
		' below and are returned at the end, unless the TAPI check returns 6 or 7 first.
		If (RetVal = 1) Then
			SetInfoByCS = RetVal
			Exit Function
		End If
		
		If oCentralServices.Mode = cCentralServices.CS_NORMALMODE Then
			' The value is "1" in normal mode and "0" in graduated mode.
			myUseCS.RegValueData = "1"
			
			oCentralServices.InitTabs()
			CSReturn = oCentralServices.MyAocCS.GetGlobalProperties
			If CSReturn = 0 Then
				oCentralServices.ReadGlobalInfo()
				aCSGlobalProperty = CType(oCentralServices.MyGlobalProperty("VoIPBoardAddress"), cCSpropertyString)
				mvarIPLANAdd = aCSGlobalProperty.Value
			Else
				ShowCSError(CSReturn)
				SetInfoByCS = 1
				Exit Function 'failes
			End If
			
			CSReturn = oCentralServices.MyAocCS.GetUserProperties
			If CSReturn = 0 Then
				oCentralServices.ReadUserInfo()
				' mvarCCC overrides the topology reported by central services for these two
				' connection types.
				If DefInstance.mvarCCC = "ThirdCSTALAN" Then
					oCentralServices.MyUserTopology.Value = cAcdImp.MediaServerType.CSTA_via_LAN_with_Gateway
				End If
				If DefInstance.mvarCCC = "ThirdRSPI" Then
					oCentralServices.MyUserTopology.Value = cAcdImp.MediaServerType.ChipPC
				End If
				
				' Only profiles from Reception to Administrative are used. Outside that range, the
				' profile and the radio buttons keep their previous values.
				If oCentralServices.MyUserProfil.Value >= cAcdImp.ProfileType.Reception And oCentralServices.MyUserProfil.Value <= cAcdImp.ProfileType.Administrative Then
					' A profile read from the ini file wins over the one from central services.
					' The radio buttons still follow mvarProfile.
					If Not mvarbIsProfileReadFromIni Then
						' Str puts a leading space before a positive number and Trim removes it,
						' so Str(2) gives " 2" and then "2", which matches the CStr of the enum
						' values in the Select Case below.
						DefInstance.mvarProfile = Trim(Str(oCentralServices.MyUserProfil.Value))
					End If
					Select Case mvarProfile
						Case CStr(cAcdImp.ProfileType.Reception)
							_OptionProfile_0.Checked = True
						Case CStr(cAcdImp.ProfileType.User)
							_OptionProfile_1.Checked = True
						Case CStr(cAcdImp.ProfileType.Supervision)
							_OptionProfile_2.Checked = True
						Case CStr(cAcdImp.ProfileType.Administrative)
							_OptionProfile_3.Checked = True
					End Select
				End If
				
				' An empty EDN leaves the previous phone number and EDN unchanged.
				If Len(Trim(oCentralServices.MyUserEDN.Value)) > 0 Then
					DefInstance.mvarPhoneSetNumber = Trim(oCentralServices.MyUserEDN.Value)
					DefInstance.mvarIP_EDN = Trim(oCentralServices.MyUserEDN.Value)
				End If
				
				' For SIP users the MAC address from central services is written to
				' HKEY_CURRENT_USER, or the stored value is deleted when it is empty, so the
				' registry always follows central services.
				If oCentralServices.MyUserPIMphonyType.Value = cAcdImp.PIMphonyType.SIP_PIMphony Then
					DefInstance.mvarbIsPhoneSet = False
					If oCentralServices.MyUserMacAddress.Value.Length > 0 Then
						oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "Lormevan UASig", "Global", "MAC Address", oCentralServices.MyUserMacAddress.Value)
					Else
						oRegObj.DeleteKey(HKEY_CURRENT_USER, "Lormevan UASig", "Global", "MAC Address")
					End If
				Else
					DefInstance.mvarbIsPhoneSet = True
				End If
				
				' TAPI is checked only when a number is known and the wizard has not configured
				' the set. Otherwise the function falls through to its final return.
				If Len(DefInstance.mvarPhoneSetNumber) > 0 Then 'phone is an OTC
					If Not DefInstance.mvarbIsWizConfigured Then 'if the phone is set from wizard user do not need TSPI so we will not check tapi
						If oCentralServices.MyUserPIMphonyType.Value = cAcdImp.PIMphonyType.SIP_PIMphony Then
							'do not check tapi if the user is sip 
						End If
						If IsTAPIConfigured() Then
							SetInfoByCS = 7 'phone that is OTC and TAPI is configured
							Exit Function
						Else
							SetInfoByCS = 6 ' phone that is OTC and TAPI is not configured
							Exit Function
						End If
					End If
				End If
			Else
				ShowCSError(CSReturn)
				SetInfoByCS = 1 'failes
				Exit Function
			End If
		ElseIf oCentralServices.Mode = cCentralServices.CS_GRADUATEDMODE Then
			myUseCS.RegValueData = "0"

			SetInfoByCS = 2 'phone told us that is not OTS
			Exit Function
		End If
		
		SetInfoByCS = RetVal
		Exit Function
WError: 
		' The error path returns whatever RetVal held when the failure happened.
		Trace.WriteLine("SetInfoByCS failed : " & Err.Description)
		SetInfoByCS = RetVal
	End Function
	
	'purpose: One step before navigating to frmPhone  - get data from CS
	'returns    0 for success
	'returns    1 for error
	'returns    2 for moving back step if the phone is not OTS
	'retuerns  3 if need to wait for login user on cs
	Private Function GetInfoByCS() As Short
		Dim RetVal As Integer
		Dim CSReturn As Integer
		Dim aCSGlobalProperty As cCSpropertyString
		
		RetVal = 5
		
		If oCentralServices.Mode = cCentralServices.CS_NORMALMODE Then
			myUseCS.RegValueData = "1"
			
			oCentralServices.InitTabs()
			CSReturn = oCentralServices.MyAocCS.GetGlobalProperties
			' Return 29 is accepted here, unlike in SetInfoByCS, because LoginCS calls this after
			' LoginUser returned 29 and the global properties must still be read then.
			If CSReturn = 0 Or CSReturn = 29 Then
				oCentralServices.ReadGlobalInfo()
				aCSGlobalProperty = CType(oCentralServices.MyGlobalProperty("VoIPBoardAddress"), cCSpropertyString)
				mvarIPLANAdd = aCSGlobalProperty.Value
			Else
				ShowCSError(CSReturn)
				GetInfoByCS = 1 '1 is for failes
				Exit Function
			End If
			
			CSReturn = oCentralServices.MyAocCS.GetUserProperties
			If CSReturn = 0 Then
				oCentralServices.ReadUserInfo()

				If Not mvarbIsProfileReadFromIni Then 'if no profile included in the ise file
					If oCentralServices.MyUserProfil.Value >= cAcdImp.ProfileType.Reception And oCentralServices.MyUserProfil.Value <= cAcdImp.ProfileType.Administrative Then
						DefInstance.mvarProfile = Trim(Str(oCentralServices.MyUserProfil.Value))
					Else
						' Outside the Reception..Administrative range, the profile falls back to
						' the text "2".
						DefInstance.mvarProfile = Trim(Str(CShort(2)))
					End If
				End If

				' Unlike SetInfoByCS, the radio buttons are set every time, even when the value is
				' out of range or came from the ini file.
				Select Case mvarProfile
					Case CStr(cAcdImp.ProfileType.Reception)
						_OptionProfile_0.Checked = True
					Case CStr(cAcdImp.ProfileType.User)
						_OptionProfile_1.Checked = True
					Case CStr(cAcdImp.ProfileType.Supervision)
						_OptionProfile_2.Checked = True
					Case CStr(cAcdImp.ProfileType.Administrative)
						_OptionProfile_3.Checked = True
				End Select
				
				If Len(Trim(oCentralServices.MyUserEDN.Value)) > 0 Then
					DefInstance.mvarPhoneSetNumber = Trim(oCentralServices.MyUserEDN.Value)
					DefInstance.mvarIP_EDN = Trim(oCentralServices.MyUserEDN.Value)
				End If
				
				If oCentralServices.MyUserPIMphonyType.Value = cAcdImp.PIMphonyType.SIP_PIMphony Then
					DefInstance.mvarbIsPhoneSet = False ' SIP user must enter password
					If oCentralServices.MyUserMacAddress.Value.Length > 0 Then
						oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "Lormevan UASig", "Global", "MAC Address", oCentralServices.MyUserMacAddress.Value)
					Else
						oRegObj.DeleteKey(HKEY_CURRENT_USER, "Lormevan UASig", "Global", "MAC Address")
					End If
				ElseIf oCentralServices.MyUserPIMphonyType.Value = cAcdImp.PIMphonyType.ximpact Then
					DefInstance.mvarbIsPhoneSet = True ' 9620 set still not in password authentication phase
				End If
				
				If Len(DefInstance.mvarPhoneSetNumber) > 0 Then 'phone is an OTC
					If Not DefInstance.mvarbIsWizConfigured Then 'if the phone is set from wizard user do not need TSPI so we will not check tapi
						If oCentralServices.MyUserPIMphonyType.Value = cAcdImp.PIMphonyType.SIP_PIMphony Then
							'do not check tapi if the user is sip 
						End If
						If IsTAPIConfigured() Then
							GetInfoByCS = 7 'phone that is OTC and TAPI is configured
							Exit Function
						Else
							GetInfoByCS = 6 ' phone that is OTC and TAPI is not configured
							Exit Function
						End If
					End If
				End If
			Else
				ShowCSError(CSReturn)
				GetInfoByCS = 1 'failes
				Exit Function
			End If
		End If
	End Function
	
	'purpose: Login the user to the central services if he is a SIP user
	Private Function LoginCS() As Integer
		Dim CSReturn As Integer
		Dim EdnUserName As String
		Dim UsernameToLogin As String
		Dim Msg As String
		
		txtPhonePassword.Enabled = True
		lbPhoneNumberMessage.Text = String.Empty 'delete old messages
		'Get Information from AOC Cental Services (CS)
		'In case of RSPI set and OTS , Get the IP address from PIMphony/CS
		If Me.chkWithoutCS.Checked = True Then
			'If the user is not using CS then move to PhoneForm.
			oCentralServices.Mode = cCentralServices.CS_GRADUATEDMODE 'AOC 6 will not contact CS after he login the user.
			LoginCS = 3 'User is not using CS so jump to phone form
			Exit Function
		End If
		
		If IsPIMphonyInUse Then
			Msg = mvarPhoneResObj.GetString("#08501#Invalid operation. %0 is in-use. We recommend that you close %1 and try again.")
			Msg = localize.ReplaceHolders(Msg, CStr(mCustom.strPIMphonyShortName), CStr(mCustom.strPIMphonyShortName))
			MsgBox(Msg, MsgBoxStyle.Exclamation, Me.Text)
			LoginCS = 3
			Exit Function
		End If
		
		
		' The combo shows entries like "Test User (1234)". ReadLoginPhone keeps only the text
		' inside the last parentheses, so LoginUser gets "1234".
		EdnUserName = ReadLoginPhone(cmbPhoneNumber.Text) 'the user name may change by login process
		UsernameToLogin = EdnUserName 'AOC user name from the login page
		
		CSReturn = oCentralServices.MyAocCS.LoginUser(UsernameToLogin, txtPhonePassword.Text)
		
		' The result 3 keeps the user on the login step, 4 asks for a new password and 5 returns
		' to the phone form. Every failure clears the password box.
		Select Case CSReturn
			Case 29   'user not logged in AOC
				GetInfoByCS()
				chkRememberNewPassword.Checked = chkRememberPassword.Checked
				LoginCS = 4 'ask for new pw
				Exit Function
			Case 0  'All is OK.
				GetInfoByCS()
				' The password and the remember choice are kept only after a successful login, and
				' then the text box is cleared.
				mvarPhoneSetPassword = txtPhonePassword.Text
				mvarbRememberPassword = chkRememberPassword.Checked
				txtPhonePassword.Text = String.Empty
				LoginCS = 5 'return to phone form
				Exit Function
			Case 4  'error
				lbPhoneNumberMessage.Text = mvarPhoneResObj.GetString("#05515#Unknown user")
				txtPhonePassword.Text = String.Empty
				LoginCS = 3 'wait for login user
				Exit Function
			Case 60
				lbPhoneNumberMessage.Text = mvarPhoneResObj.GetString("#05548#SIP user")
				txtPhonePassword.Text = String.Empty
				LoginCS = 3 'wait for login user
				Exit Function
			Case 8  'error
				lbPhoneNumberMessage.Text = mvarPhoneResObj.GetString("#06140#Invalid Password")
				txtPhonePassword.Text = String.Empty
				LoginCS = 3 'wait for login user
				Exit Function
			Case 38
				lbPhoneNumberMessage.Text = mvarPhoneResObj.GetString("#05520#Account locked due to 3 bad passwords. Account is locked for five minutes.")
				txtPhonePassword.Text = String.Empty
				LoginCS = 3 'wait for login user
				Exit Function
			Case Else 'error
				lbPhoneNumberMessage.Text = mvarPhoneResObj.GetString("#05518#Unknown error (" & Str(CSReturn) & ")")
				txtPhonePassword.Text = String.Empty
				LoginCS = 3 'wait for login user
				Exit Function
		End Select
	End Function
	
	
	
	Private Function UseCSSession() As Integer
		Dim CSReturn As Integer
		Dim RetVal As Integer 'return the next step if exit before initForm
		oCentralServices.MyAocCS.SetSessionId(gsAocCSSessionId)
		If gsAocCSSessionUser IsNot Nothing Then
			oCentralServices.MyAocCS.SetSessionUser(gsAocCSSessionUser)
		End If
		' A successful GetUserProperties is the only proof that the reused session id is still
		' valid.
		CSReturn = oCentralServices.MyAocCS.GetUserProperties 'will success if pimphony or aoc is already exist
		If CSReturn = 0 Then
			RetVal = 5
		Else
			' A rejected session id is dropped so later calls do not reuse it, and the user is
			' sent to the login step.
			gsAocCSSessionId = Nothing
			RetVal = LoginCS
		End If
		UseCSSession = RetVal
	End Function
	
	'------------------------------------------------------
	'PURPOSE: Check the current user if the tapi is configured
	'------------------------------------------------------
	Private Function IsTAPIConfigured() As Boolean
		Dim AppName As String
		Dim Company As String
		Dim RetVal As String
		
		AppName = oRegObj.AppName
		Company = oRegObj.Company
		' Company is switched for the lookup so it lands under the Microsoft telephony key in
		' HKEY_LOCAL_MACHINE. AppName and Company are put back right after.
		oRegObj.Company = "Microsoft"
		'look for install property
		RetVal = oRegObj.GetSettingLongFromHKey(HKEY_LOCAL_MACHINE, "Windows", "CurrentVersion\Telephony\Locations", "CurrentID", "0")
		oRegObj.AppName = AppName
		oRegObj.Company = Company
		
		' A CurrentID that is missing, 0 or not numeric counts as not configured, because Val("")
		' is 0.
		If Val(RetVal) <= 0 Then
			IsTAPIConfigured = False
		Else
			IsTAPIConfigured = True
		End If
	End Function
	
	Private Function IsPIMphonyInUse() As Boolean
		Dim Fvar As Long
		Dim Res As Boolean
		
		' FindWindow matches the exact window caption, so only a window with this title counts as
		' in use. The class name is empty, not vbNullString: Mono cannot pass Nothing through a
		' Declare string, and an empty class name matches any class.
		Fvar = SubMain.FindWindow("", "M-Lormevan PIMphony")
		If Fvar <> 0 Then
			Res = True
		Else
			Res = False
		End If
		
		IsPIMphonyInUse = Res
	End Function
	
	Private Sub cmdNavCancel_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNavCancel.Click
		On Error GoTo Error_Renamed
		
		Me.Close()
		
		Exit Sub
Error_Renamed: 	
		LogError("frmWizard.cmdNavCancel_Click", Me, "", "")
		Resume Next
	End Sub
	
	Private Sub cmdNavBack_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNavBack.Click
		On Error GoTo Error_Renamed
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' StepStack holds the visited steps, and Back returns to the last one.
		Dim ostepID As Short = StepStack.Pop()
		initStep(ostepID, DIR_BACK)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Exit Sub
Error_Renamed: 	
		LogError("frmWizard.cmdNavBack_Click", Me, "", "")
		Resume Next
	End Sub
	
	Private Sub cmdNavNext_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNavNext.Click
		On Error GoTo Error_Renamed
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Dim nNextStep As Short
		
		nNextStep = getNextStep(mnCurStep)
		initStep(nNextStep, DIR_NEXT)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Exit Sub
Error_Renamed: 	
		LogError("frmWizard.cmdNavNext_Click", Me, "", "")
		Resume Next
	End Sub
	
	Private Sub cmdNavFinish_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNavFinish.Click
		On Error GoTo Error_Renamed
		
		SaveSettings()
		Me.Close()
		
		Exit Sub
Error_Renamed: 	
		LogError("frmWizard.cmdNavFinish_Click", Me, "", "")
		Resume Next
	End Sub
	
	Private Sub ShowCSError(ByVal ErrorNum As Integer)
		Dim ErrorMsg As String
		ErrorMsg = mvarPhoneResObj.GetString("#05523#Central Services connection error. Contact your telephony administrator.") & vbCrLf & "(" & Str(ErrorNum) & " " & AocCS.RallarexError.GetMessageFromError(ErrorNum) & ")"
		MsgBox(ErrorMsg, MsgBoxStyle.Critical, Me.Text)
	End Sub
	
	'purpose: check if there is a consistency between the registry and psw data and the real info from the centeral services
	'return true if all is OK else false
	Function CheckConfig() As Boolean
		Dim RetVal As Boolean
		Dim CSReturn As Integer
		Dim PimphonyType As Integer
		Dim RegPimphonyType As Integer
		Dim RegMacAddress As String
		Dim globalProfile As Integer
		
		' Process:
		' SwitchName is not empty AND:
		' Login to Central using SwitchName and port number.
		' Then check the following: Profile, PimphonyType, Mac address, EDN.
		
		RetVal = True 'all is OK
		' An empty SwitchName means nothing is configured yet, so the function returns False
		' without contacting central services.
		mvarCSTAIPAdd = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "TSpi_CSTA", "", "SwitchName", "")
		If (mvarCSTAIPAdd = vbNullString) Then
			CheckConfig = False
			Exit Function
		End If
		
		' Unlike SetInfoByCS, an existing cCentralServices object is reused here.
		If oCentralServices Is Nothing Then
			oCentralServices = New cCentralServices
		End If
		
		' The address comes from CSIpAddress and falls back to the SwitchName just read.
		CSReturn = oCentralServices.InitConnection(ReadCSIpAddressParam, PortNumberCombo.Text, cCentralServices.CS_DEFAULTTIMEOUT, ConnectionModeCheckBox.Checked)
		If (CSReturn <> 0) Then
			CheckConfig = False
			Exit Function
		End If
		
		' CheckConfig never logs in itself. It relies on the stored session, and any failed call
		' returns False.
		CSReturn = oCentralServices.MyAocCS.SetSessionId(gsAocCSSessionId)
		If (CSReturn <> 0) Then
			CheckConfig = False
			Exit Function
		End If
		
		CSReturn = oCentralServices.MyAocCS.SetSessionUser(gsAocCSSessionUser)
		If (CSReturn <> 0) Then
			LogError("frmWizard.CheckConfigSetSessionUser(" & gsAocCSSessionUser & ")=" & CStr(CSReturn), Nothing, "", "")
			CheckConfig = False
			Exit Function
		End If
		
		oCentralServices.InitTabs()
		
		CSReturn = oCentralServices.MyAocCS.GetGlobalProperties
		If CSReturn <> 0 Then
			CheckConfig = False
			Exit Function
		End If
		
		CSReturn = oCentralServices.MyAocCS.GetUserProperties
		If CSReturn <> 0 Then
			CheckConfig = False
			Exit Function
		End If
		
		oCentralServices.ReadGlobalInfo()
		oCentralServices.ReadUserInfo()
		
		'Compare Profile
		globalProfile = GetProductProfil()
		Dim userProfile As Integer = oCentralServices.MyUserProfil.Value
		If (globalProfile <> userProfile) Then
			RetVal = False
			LogError("frmWizard.CheckConfigProfile does not match", Nothing, "", "")
		End If
		
		' Compare PimphonyType
		PimphonyType = oCentralServices.MyUserPIMphonyType.Value
		RegPimphonyType = CInt(Val(oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", oCentralServices.MyUserPIMphonyType.RegValue, "")))
		
		If (PimphonyType <> RegPimphonyType) Then
			RetVal = False
			LogError("frmWizard.CheckConfigPhoneType does not match", Nothing, "", "")
		End If
		
		' Compare MAC address
		RegMacAddress = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", oCentralServices.MyUserMacAddress.RegValue, "")
		' The MAC addresses are compared after trimming both sides. The EDN below is compared
		' untrimmed.
		If (Trim(oCentralServices.MyUserMacAddress.Value) <> Trim(RegMacAddress)) Then
			LogError("frmWizard.CheckConfigMacAddress does not match", Nothing, "", "")
			RetVal = False
		End If
		
		' Compare EDN
		If oCentralServices.MyUserEDN.Value <> GetCurrentEDN Then
			LogError("frmWizard.CheckConfigEDN does not match", Nothing, "", "")
			RetVal = False
		End If
		
		CheckConfig = RetVal
	End Function
	
	Private Sub launchRegisterUser()
		Try
			Dim commandProcess As New Process
			Dim file As String = IO.Path.Combine(Application.StartupPath, "Registration.exe")
			commandProcess.StartInfo.FileName = file
			commandProcess.StartInfo.UseShellExecute = False
			commandProcess.Start()
			commandProcess.WaitForExit()
		Catch ex As Exception
		End Try
	End Sub
	
	
	Private Function GetCurrentEDN() As String
		Dim RetVal As String
		Dim FoundInPrefer As Boolean
		Dim FoundInCommon As Boolean
		Dim ReadKey As String
		' Under Option Strict Off a nonzero length counts as True, so a number that is already set
		' wins over the registry.
		If Len(Trim(mvarPhoneSetNumber)) Then
			RetVal = mvarPhoneSetNumber
		Else
			FoundInPrefer = False
			FoundInCommon = False
			'----------------------------------------------------------------------------------------------
			' PIMphony will save it's last set in this case.
			' If Aoc try to use it's preferred line value can cause the user to be logged out from Pimphony
			' Read the preferred line from the StartLastSet.
			'----------------------------------------------------------------------------------------------
			ReadKey = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCDial", "Preference", "Preferred Line", "")
			
			If Len(ReadKey) = 0 Then
				ReadKey = oRegObj.GetSettingFromHKey(HKEY_LOCAL_MACHINE, "4902\AOCDial", "Preference", "Preferred Line", "")
				If Len(ReadKey) <> 0 Then
					FoundInCommon = True
				End If
			Else
				FoundInPrefer = True
			End If
			
			If FoundInPrefer Or FoundInCommon Then
				RetVal = getNumberFromPreferredLine(ReadKey)
			Else
				RetVal = GetPreviousPhoneNumber()
			End If
		End If
		GetCurrentEDN = RetVal
	End Function
	
	Private Sub txtPhonePassword_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPhonePassword.TextChanged
		SetCmdNavByTxtControl(txtPhonePassword.Text)
		' Any change to the password disables Finish until a login succeeds again.
		cmdNavFinish.Enabled = False
	End Sub
	
	Private Sub txtPhonePassword_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		SelectCtrlxText(txtPhonePassword)
	End Sub
	
	Private Sub cmbPhoneNumber_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Me.cmbPhoneNumber.SelectionStart = 0
		Me.cmbPhoneNumber.SelectionLength = Len(Me.cmbPhoneNumber.Text)
	End Sub
	
	'Purpose: Set the login combo box list
	Private Function SetLoginList(ByVal strLastLogin As String) As String
		Dim I As Integer
		Dim j As Integer
		Dim Edn As String
		Dim FirstName As String
		Dim LastName As String
		Dim ReturnName As String
		
		ReturnName = String.Empty
		Try
			j = 0
			I = 0
			cmbPhoneNumber.Items.Clear()
			cmbPhoneNumber.Text = ""
			' GetUsers returns the user count in j. When it is zero, only the last login is
			' offered.
			oCentralServices.MyAocCS.GetUsers(j)
			If (j = 0) Then
				If Not strLastLogin Is Nothing Then
					cmbPhoneNumber.Items.Add(strLastLogin)
					cmbPhoneNumber.Text = strLastLogin
				End If
			Else
				For I = 0 To j - 1
					UserCS = New AocCS.CSUser
					oCentralServices.MyAocCS.ReadUserAt(I, UserCS)
					ReturnName = ""
					FirstName = Trim(UserCS.FirstName)

					' A name that starts with "_EDN" counts as empty.
					If (FirstName.StartsWith("_EDN")) Then
						FirstName = ""
					End If

					LastName = Trim(UserCS.LastName)

					If (LastName.StartsWith("_EDN")) Then
						LastName = ""
					End If

					Edn = Trim(UserCS.EDN)

					' Entries are built as "Last First (EDN)", for example "User Test (1234)".
					' With no name the entry is the bare EDN.
					If (LastName.Length <> 0) Then
						ReturnName = LastName
					End If
					If (FirstName.Length <> 0) Then
						If (ReturnName.Length <> 0) Then
							ReturnName = ReturnName & " " & FirstName
						Else
							ReturnName = FirstName
						End If
					End If
					
					' In any case, return edn
					If ReturnName.Length <> 0 Then
						ReturnName = ReturnName & " (" & Edn & ")"
					Else
						ReturnName = Edn
					End If
					cmbPhoneNumber.Items.Add(ReturnName)
				Next 
				If cmbPhoneNumber.Items.Contains(strLastLogin) Then
					cmbPhoneNumber.Text = strLastLogin
				End If
				' Matching by extracted EDN lets a stored bare number select the full entry. A
				' later match overrides an earlier one.
				For I = 0 To j - 1
					If ReadLoginPhone(cmbPhoneNumber.Items.Item(I)) = strLastLogin Then
						cmbPhoneNumber.Text = CStr(cmbPhoneNumber.Items.Item(I))
					End If
				Next 
			End If
		Catch ex As Exception
			Trace.WriteLine("SetLoginList failed : " & ex.Message)
		End Try
		' The value returned is the last entry built, or empty when there are no users.
		SetLoginList = ReturnName 'only for tests
		
	End Function
	
	Private Function ReadLoginPhone(ByRef strNameNumber As String) As String
		Dim startPos As Integer
		Dim endPos As Integer
		Dim NameNumber As String = strNameNumber.Trim()

		' Only text ending in ")" is parsed. Taking the last "(" means "A (B) (1234)" still gives
		' "1234". Text with no "(" is returned trimmed.
		If (NameNumber.EndsWith(")")) Then
			' We expect string like: Test User (1234) or just 1234 or anything else
			' ending with ')'
			' look for occurence of '('
			' Pimphony forwarding issue - Take the last '(', * ')'
			startPos = NameNumber.LastIndexOf("(")
			endPos = NameNumber.LastIndexOf(")")
			If (startPos >= 0 And endPos >= 0) Then
				NameNumber = NameNumber.Substring(startPos + 1, endPos - startPos - 1)
			End If
		End If
		
		ReadLoginPhone = NameNumber
	End Function
	
	'------------------------------------------------------------------------
	'PURPOSE: Read the central services Port number information
	'returns: The port number string
	'------------------------------------------------------------------------
	Private Function ReadCSPortParam() As String
		Dim PortNum As String
		Dim RetVal As String
		PortNum = Trim(oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "CSPort", ""))
		' An empty stored port is replaced by "0" and written back. The connection mode handler
		' treats "0" as "use the first listed port".
		If Len(PortNum) = 0 Then
			RetVal = CStr(0)
			oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "CSPort", RetVal)
		Else
			RetVal = PortNum
		End If
		ReadCSPortParam = RetVal
	End Function
	
	'------------------------------------------------------------------------
	'PURPOSE: Read the central services IP Address information
	'RETURN: The central services IP Address
	'------------------------------------------------------------------------
	Private Function ReadCSIpAddressParam() As String
		Dim RetVal As String
		RetVal = oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "CSIpAddress", "")
		If Len(RetVal) = 0 Then
			RetVal = mvarCSTAIPAdd
		End If
		ReadCSIpAddressParam = RetVal
	End Function
	
	'------------------------------------------------------------------------
	'PURPOSE: Read the central services HTTPS information
	'RETURN: The central services HTTPS
	'------------------------------------------------------------------------
	Private Function ReadCSHttpsParam() As Boolean
		Dim RetVal As Boolean
		Dim ReadKey As String
		ReadKey = Trim(oRegObj.GetSettingFromHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "CSHttps", "0"))
		If Len(ReadKey) <> 0 Then
			RetVal = (ReadKey = "1")
		Else
			RetVal = False
			oRegObj.SaveSettingToHKey(HKEY_CURRENT_USER, "4902\AOCPhone", "Settings", "CSHttps", CStr(RetVal))
		End If
		ReadCSHttpsParam = RetVal
	End Function


	Private Sub ConnectionModeCheckBox_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ConnectionModeCheckBox.CheckedChanged

		' Auto connection detection

		Dim CSPort As String

		CSPort = ReadCSPortParam() ' backup

		If ConnectionModeCheckBox.Checked Then
			ConnectionModePicture.Image = ConnectionModeImageList.Images(0)
			PortNumberCombo.Items.Clear()
			' 50443 is offered only when IPAddressSelection is 1, and it comes before 443, so it
			' becomes the default at index 0.
			If (IPAddressSelection = 1) Then
				PortNumberCombo.Items.Add("50443")
			End If
			PortNumberCombo.Items.Add("443")
		Else
			ConnectionModePicture.Image = ConnectionModeImageList.Images(1)
			PortNumberCombo.Items.Clear()
			PortNumberCombo.Items.Add("80")
		End If

		' A stored standard port selects the first port of the new mode, so a stored 443 with the
		' box unchecked gives 80. Any other stored port is typed into the combo, so a custom port
		' survives a mode switch.
		If (CSPort = "0") Or (CSPort = "80") Or (CSPort = "443") Then
			PortNumberCombo.SelectedIndex = 0
		Else
			PortNumberCombo.SelectAll()
			PortNumberCombo.SelectedText = CSPort
		End If

	End Sub


	Private Sub PortNumberCombo_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PortNumberCombo.TextChanged
		Try
			' Val reads only the leading digits, so "80a" becomes "80" and "" becomes "0". Setting
			' Text raises this event again, but the second pass finds the text already equal.
			Dim d As Integer = Val(PortNumberCombo.Text)
			If (d.ToString <> PortNumberCombo.Text) Then
				PortNumberCombo.Text = d.ToString
			End If
		Catch ex As Exception
			PortNumberCombo.SelectedIndex = 0
		End Try
	End Sub

	Private Sub chkLaunchAtPCStartup_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLaunchAtPCStartup.CheckedChanged
		' Minimized launch depends on launch at startup. Unchecking startup clears and disables
		' it, and checking startup turns it on.
		If chkLaunchAtPCStartup.Checked = False Then
			chkLaunchMinimized.Checked = False
			chkLaunchMinimized.Enabled = False
		Else
			chkLaunchMinimized.Checked = True
			chkLaunchMinimized.Enabled = True
		End If
	End Sub
End Class
