Partial Class frmWizard
	Inherits System.Windows.Forms.Form
	Friend WithEvents ConnectionModeCheckBox As System.Windows.Forms.CheckBox
	Public WithEvents cmdIpDetect As System.Windows.Forms.Button
	Friend WithEvents grpStartupOptions As System.Windows.Forms.GroupBox
	Friend WithEvents chkLaunchAtPCStartup As System.Windows.Forms.CheckBox
	Friend WithEvents chkLaunchMinimized As System.Windows.Forms.CheckBox
	Public WithEvents fraStepIntro As System.Windows.Forms.Panel
	Public WithEvents fraStepIP As System.Windows.Forms.Panel
	Public WithEvents fraStepDialingProperties As System.Windows.Forms.Panel
	Public WithEvents fraStepFinish As System.Windows.Forms.Panel
	Public WithEvents fraStepBadIP As System.Windows.Forms.Panel
	Public WithEvents fraStepPhoneNumber As System.Windows.Forms.Panel
	Friend WithEvents chkRememberPassword As System.Windows.Forms.CheckBox
	Public WithEvents imgWizard As System.Windows.Forms.PictureBox
	Public WithEvents lbPhoneNumberMessage As System.Windows.Forms.Label
	Public WithEvents cmbPhoneNumber As System.Windows.Forms.ComboBox
	Public WithEvents fraStepDefaultPassword As System.Windows.Forms.Panel
	Friend WithEvents grpDefaultPassword As System.Windows.Forms.GroupBox
	Public WithEvents txtPhonePassword As System.Windows.Forms.TextBox
	Public WithEvents lbPhonePassword As System.Windows.Forms.Label
	Friend WithEvents lbNewPassword As System.Windows.Forms.Label
	Friend WithEvents lbConfirmPassword As System.Windows.Forms.Label
	Friend WithEvents chkRememberNewPassword As System.Windows.Forms.CheckBox
	Friend WithEvents txtNewPassword As System.Windows.Forms.TextBox
	Friend WithEvents txtConfirmPassword As System.Windows.Forms.TextBox
	Public WithEvents lbPhoneNumber As System.Windows.Forms.Label
	Friend WithEvents lbPhoneSetType As System.Windows.Forms.Label
	Friend WithEvents grpProfile As System.Windows.Forms.GroupBox
	Public WithEvents fraStepProfile As System.Windows.Forms.Panel
	Friend WithEvents txtIPAddress As System.Windows.Forms.ComboBox
	Friend WithEvents grpYourInformation As System.Windows.Forms.GroupBox
	Friend WithEvents lbPhoneSetTypeLabel As System.Windows.Forms.Label
	Friend WithEvents lbIdentificationLabel As System.Windows.Forms.Label
	Friend WithEvents lbIdentification As System.Windows.Forms.Label
	Friend WithEvents chkEasyLocationSwitch As System.Windows.Forms.CheckBox
	Friend WithEvents cmbLanWanSelect As drariFen.FlatComboBox
End Class
