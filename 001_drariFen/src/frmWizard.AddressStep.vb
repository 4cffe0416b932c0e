' Fills the wizard's identification labels and its LAN/WAN address step from central services and
' per-user registry settings. Addresses, ports and secure flags are loaded into two-slot arrays,
' where index 0 is LAN and 1 is WAN. The selection combo picks a slot, and its change handler
' copies that slot into the address box, the port combo and the secure checkbox. When the address
' box is validated, its text is written back into the current slot, so each slot keeps its own
' address while the user switches.
Option Strict Off
Option Explicit On

Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Builds the text as name and first name, then the MyUserEDN value in brackets. With name "N",
	''' first name "F" and value "100" it gives "N F (100)". With both names empty it gives "100"
	''' with no brackets.
	''' </summary>
	Private Sub SetYourInformation()
		
		Dim sLogonName As String
        Dim sFirstname As String
		
		'Show your information (physical or soft phone ?) for TAPI only
		If SubMain.oCentralServices.MyUserPIMphonyType.Value = 1 Then
            lbPhoneSetType.Text = SubMain.mvarPhoneResObj.GetString("#05534#Multimedia PC-based set")
		Else 
            lbPhoneSetType.Text = SubMain.mvarPhoneResObj.GetString("#05533#Physical set")
		End If 
        sLogonName = SubMain.oCentralServices.Name
        lbIdentification.Text = ""
        If sLogonName <> "" Then
            lbIdentification.Text = sLogonName & " "
        End If
		'Show who are the logon & application data loaded
        sFirstname = SubMain.oCentralServices.Firstname
        If sFirstname <> "" Then
            lbIdentification.Text = lbIdentification.Text & sFirstname & " "
        End If
        If sLogonName <> "" Or sFirstname <> "" Then
            lbIdentification.Text = lbIdentification.Text & "("
        End If
        lbIdentification.Text = lbIdentification.Text & SubMain.oCentralServices.MyUserEDN.Value
        If sLogonName <> "" Or sFirstname <> "" Then
            lbIdentification.Text = lbIdentification.Text & ")"
        End If
	End Sub
	
	Private Sub UpdateIPAddressList()
        Dim CSIP As String
		
		txtIPAddress.Items.Clear()
        ' CSIpAddress is the fallback when no LAN_IP is stored.
        CSIP = oRegObj.GetSettingFromHKey( _
                HKEY_CURRENT_USER, _
                "4902\AOCPhone", _
                "Settings", _
                "CSIpAddress", _
                "")
		
		' The CSIpAddress read above must stay before the check below, which substitutes it when
		' LAN_IP is empty.
		strIPAddress(0) = oRegObj.GetSettingFromHKey( _
                HKEY_CURRENT_USER, _
                "4902\AOCPhone", _
                "EasySwitching", _
                "LAN_IP", _
                "")
        If strIPAddress(0).Length = 0 Then
            strIPAddress(0) = CSIP
        End If
		
		strIPAddress(1) = oRegObj.GetSettingFromHKey( _
                HKEY_CURRENT_USER, _
                "4902\AOCPhone", _
                "EasySwitching", _
                "WAN_IP", _
                "")
		
        ' The stored string, "True" by default, is converted to Boolean implicitly because Option
        ' Strict is off. The checkbox is hidden by the next call whatever this value is.
        chkEasyLocationSwitch.Checked = oRegObj.GetSettingFromHKey( _
                HKEY_CURRENT_USER, _
                "4902\AOCPhone", _
                "EasySwitching", _
                "Active", _
                "True")
		SetEasyLocationCheckboxState()
		
		' A port of "-1" marks a missing value. In that case the selection handler leaves the port
		' combo's current text unchanged.
		strEasySwitching_Port(0) = oRegObj.GetSettingFromHKey( _
                HKEY_CURRENT_USER, _
                "4902\AOCPhone", _
                "EasySwitching", _
                "LAN_Port", _
                "-1")
		strEasySwitching_Port(1) = oRegObj.GetSettingFromHKey( _
                HKEY_CURRENT_USER, _
                "4902\AOCPhone", _
                "EasySwitching", _
                "WAN_Port", _
                "-1")
		
		' The defaults differ per slot: LAN starts not secure ("0") and WAN starts secure ("1").
		strEasySwitching_Secure(0) = oRegObj.GetSettingFromHKey( _
                HKEY_CURRENT_USER, _
                "4902\AOCPhone", _
                "EasySwitching", _
                "LAN_Secure", _
                "0")
		strEasySwitching_Secure(1) = oRegObj.GetSettingFromHKey( _
                HKEY_CURRENT_USER, _
                "4902\AOCPhone", _
                "EasySwitching", _
                "WAN_Secure", _
                "1")
		
		' If the address box matches neither slot, IPAddressSelection keeps its previous value.
		' Setting SelectedIndex raises the change handler only when the index actually changes.
		If txtIPAddress.Text = strIPAddress(0) Then
			IPAddressSelection = 0
		ElseIf txtIPAddress.Text = strIPAddress(1) Then 
			IPAddressSelection = 1
		End If 
		
		'Later on, think of WCML for connectivity speed
		cmbLanWanSelect.SelectedIndex = IPAddressSelection
	End Sub
	
	Private Sub cmbLanWanSelect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLanWanSelect.SelectedIndexChanged
		IPAddressSelection = cmbLanWanSelect.SelectedIndex
		txtIPAddress.Text = strIPAddress(IPAddressSelection)
		
		If IPAddressSelection = 0 Then
			cmdIpDetect.Visible = True
		Else 
			cmdIpDetect.Visible = False
		End If 
		
		' The "0"/"1" string converts implicitly to the checkbox state. For WAN the checkbox is
		' also disabled, so its stored secure value cannot be changed here.
		ConnectionModeCheckBox.Checked = strEasySwitching_Secure(IPAddressSelection)
		If IPAddressSelection = 1 Then
			ConnectionModeCheckBox.Enabled = False
		Else 
			ConnectionModeCheckBox.Enabled = True
		End If 
		
		If strEasySwitching_Port(IPAddressSelection) <> "-1" Then
			PortNumberCombo.Text = strEasySwitching_Port(IPAddressSelection)
		End If 
        SetCmdNavByTxtControl(txtIPAddress.Text)
        SetEasyLocationCheckboxState()
	End Sub
	
	Private Sub txtIPAddress_Validated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtIPAddress.Validated
		' Stores the edited text in the slot of the current selection, so it is shown again when
		' that entry is reselected.
		strIPAddress(IPAddressSelection) = txtIPAddress.Text
	End Sub
	
	Private Sub txtIPAddress_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtIPAddress.TextChanged
        SetEasyLocationCheckboxState()
        SetCmdNavByTxtControl(txtIPAddress.Text)
    End Sub

    Private Sub SetEasyLocationCheckboxState()
        chkEasyLocationSwitch.Visible = False
    End Sub

End Class
