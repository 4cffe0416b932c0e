Option Strict Off
Option Explicit On 
Partial Friend Class frmWizard
	Inherits System.Windows.Forms.Form

    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWizard))
        Me.fraStepDialingProperties = New System.Windows.Forms.Panel()
        Me.cmdDialingProperties = New System.Windows.Forms.Button()
        Me.lbprefixepbx = New System.Windows.Forms.Label()
        Me.PrefixePbx = New System.Windows.Forms.Label()
        Me.lbdistanceaccesscode = New System.Windows.Forms.Label()
        Me.lblocalaccesscode = New System.Windows.Forms.Label()
        Me.lbcountry = New System.Windows.Forms.Label()
        Me.lbareacode = New System.Windows.Forms.Label()
        Me.DistanceAccessCode = New System.Windows.Forms.Label()
        Me.LocalAccessCode = New System.Windows.Forms.Label()
        Me.Country = New System.Windows.Forms.Label()
        Me.AreaCode = New System.Windows.Forms.Label()
        Me.DialingProperties = New System.Windows.Forms.Label()
        Me.fraStepProfile = New System.Windows.Forms.Panel()
        Me.grpProfile = New System.Windows.Forms.GroupBox()
        Me._OptionProfile_3 = New System.Windows.Forms.RadioButton()
        Me._OptionProfile_2 = New System.Windows.Forms.RadioButton()
        Me._OptionProfile_1 = New System.Windows.Forms.RadioButton()
        Me._OptionProfile_0 = New System.Windows.Forms.RadioButton()
        Me.grpYourInformation = New System.Windows.Forms.GroupBox()
        Me.lbIdentification = New System.Windows.Forms.Label()
        Me.lbIdentificationLabel = New System.Windows.Forms.Label()
        Me.lbPhoneSetTypeLabel = New System.Windows.Forms.Label()
        Me.lbPhoneSetType = New System.Windows.Forms.Label()
        Me.Profile = New System.Windows.Forms.Label()
        Me.fraStepDefaultPassword = New System.Windows.Forms.Panel()
        Me.grpDefaultPassword = New System.Windows.Forms.GroupBox()
        Me.txtConfirmPassword = New System.Windows.Forms.TextBox()
        Me.txtNewPassword = New System.Windows.Forms.TextBox()
        Me.chkRememberNewPassword = New System.Windows.Forms.CheckBox()
        Me.lbConfirmPassword = New System.Windows.Forms.Label()
        Me.lbNewPassword = New System.Windows.Forms.Label()
        Me.chkRememberPassword = New System.Windows.Forms.CheckBox()
        Me.txtPhonePassword = New System.Windows.Forms.TextBox()
        Me.lbPhonePassword = New System.Windows.Forms.Label()
        Me.txtIPAddress = New System.Windows.Forms.ComboBox()
        Me.grpPbxConnection = New System.Windows.Forms.GroupBox()
        Me.PortNumberCombo = New System.Windows.Forms.ComboBox()
        Me.PortLabel = New System.Windows.Forms.Label()
        Me.ConnectionModePicture = New System.Windows.Forms.PictureBox()
        Me.cmdIpDetect = New System.Windows.Forms.Button()
        Me.ConnectionModeCheckBox = New System.Windows.Forms.CheckBox()
        Me.cmbLanWanSelect = New FlatComboBox()
        Me.lblPbxIpOrName = New System.Windows.Forms.Label()
        Me.fraStepPhoneNumber = New System.Windows.Forms.Panel()
        Me.lbPhoneNumberMessage = New System.Windows.Forms.Label()
        Me.grpPhoneInformation = New System.Windows.Forms.GroupBox()
        Me.cmbPhoneNumber = New System.Windows.Forms.ComboBox()
        Me.lbPhoneNumber = New System.Windows.Forms.Label()
        Me.chkWithoutCS = New System.Windows.Forms.CheckBox()
        Me.fraStepIntro = New System.Windows.Forms.Panel()
        Me.lbIntro = New System.Windows.Forms.Label()
        Me._lblStep_0 = New System.Windows.Forms.Label()
        Me.imgWizard = New System.Windows.Forms.PictureBox()
        Me.fraStepIP = New System.Windows.Forms.Panel()
        Me.grpStartupOptions = New System.Windows.Forms.GroupBox()
        Me.chkLaunchMinimized = New System.Windows.Forms.CheckBox()
        Me.chkLaunchAtPCStartup = New System.Windows.Forms.CheckBox()
        Me.chkEasyLocationSwitch = New System.Windows.Forms.CheckBox()
        Me.fraStepFinish = New System.Windows.Forms.Panel()
        Me.lbfinishsettings = New System.Windows.Forms.Label()
        Me.lbfinish1 = New System.Windows.Forms.Label()
        Me.lbFinish = New System.Windows.Forms.Label()
        Me._lblStep_5 = New System.Windows.Forms.Label()
        Me.fraStepBadIP = New System.Windows.Forms.Panel()
        Me.ModeRestreintTitre = New System.Windows.Forms.Label()
        Me.ModeRestreintTexte = New System.Windows.Forms.Label()
        Me.picNav = New System.Windows.Forms.Panel()
        Me.cmdNavFinish = New System.Windows.Forms.Button()
        Me.cmdNavNext = New System.Windows.Forms.Button()
        Me.cmdNavBack = New System.Windows.Forms.Button()
        Me.cmdNavCancel = New System.Windows.Forms.Button()
        Me._Line1_1 = New System.Windows.Forms.Label()
        Me._Line1_0 = New System.Windows.Forms.Label()
        Me.ConnectionModeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.fraStepDialingProperties.SuspendLayout()
        Me.fraStepProfile.SuspendLayout()
        Me.grpProfile.SuspendLayout()
        Me.grpYourInformation.SuspendLayout()
        Me.fraStepDefaultPassword.SuspendLayout()
        Me.grpDefaultPassword.SuspendLayout()
        Me.grpPbxConnection.SuspendLayout()
        Me.fraStepPhoneNumber.SuspendLayout()
        Me.grpPhoneInformation.SuspendLayout()
        Me.fraStepIntro.SuspendLayout()
        Me.fraStepIP.SuspendLayout()
        Me.grpStartupOptions.SuspendLayout()
        Me.fraStepFinish.SuspendLayout()
        Me.fraStepBadIP.SuspendLayout()
        Me.picNav.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraStepDialingProperties
        '
        Me.fraStepDialingProperties.BackColor = System.Drawing.SystemColors.Control
        Me.fraStepDialingProperties.Controls.Add(Me.cmdDialingProperties)
        Me.fraStepDialingProperties.Controls.Add(Me.lbprefixepbx)
        Me.fraStepDialingProperties.Controls.Add(Me.PrefixePbx)
        Me.fraStepDialingProperties.Controls.Add(Me.lbdistanceaccesscode)
        Me.fraStepDialingProperties.Controls.Add(Me.lblocalaccesscode)
        Me.fraStepDialingProperties.Controls.Add(Me.lbcountry)
        Me.fraStepDialingProperties.Controls.Add(Me.lbareacode)
        Me.fraStepDialingProperties.Controls.Add(Me.DistanceAccessCode)
        Me.fraStepDialingProperties.Controls.Add(Me.LocalAccessCode)
        Me.fraStepDialingProperties.Controls.Add(Me.Country)
        Me.fraStepDialingProperties.Controls.Add(Me.AreaCode)
        Me.fraStepDialingProperties.Controls.Add(Me.DialingProperties)
        Me.fraStepDialingProperties.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraStepDialingProperties.Enabled = False
        Me.fraStepDialingProperties.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.fraStepDialingProperties.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStepDialingProperties.Location = New System.Drawing.Point(0, 0)
        Me.fraStepDialingProperties.Name = "fraStepDialingProperties"
        Me.fraStepDialingProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStepDialingProperties.Size = New System.Drawing.Size(478, 295)
        Me.fraStepDialingProperties.TabIndex = 35
        Me.fraStepDialingProperties.Tag = "2000"
        Me.fraStepDialingProperties.Text = "Dialing Properties"
        '
        'cmdDialingProperties
        '
        Me.cmdDialingProperties.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDialingProperties.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDialingProperties.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDialingProperties.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDialingProperties.Location = New System.Drawing.Point(361, 256)
        Me.cmdDialingProperties.Name = "cmdDialingProperties"
        Me.cmdDialingProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDialingProperties.Size = New System.Drawing.Size(107, 21)
        Me.cmdDialingProperties.TabIndex = 47
        Me.cmdDialingProperties.Text = "#01056#&Configure..."
        '
        'lbprefixepbx
        '
        Me.lbprefixepbx.BackColor = System.Drawing.SystemColors.Control
        Me.lbprefixepbx.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbprefixepbx.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbprefixepbx.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbprefixepbx.Location = New System.Drawing.Point(416, 184)
        Me.lbprefixepbx.Name = "lbprefixepbx"
        Me.lbprefixepbx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbprefixepbx.Size = New System.Drawing.Size(33, 17)
        Me.lbprefixepbx.TabIndex = 54
        Me.lbprefixepbx.Text = "0"
        '
        'PrefixePbx
        '
        Me.PrefixePbx.BackColor = System.Drawing.SystemColors.Control
        Me.PrefixePbx.Cursor = System.Windows.Forms.Cursors.Default
        Me.PrefixePbx.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrefixePbx.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrefixePbx.Location = New System.Drawing.Point(180, 184)
        Me.PrefixePbx.Name = "PrefixePbx"
        Me.PrefixePbx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrefixePbx.Size = New System.Drawing.Size(225, 17)
        Me.PrefixePbx.TabIndex = 53
        Me.PrefixePbx.Text = "#01057#Pbx Prefixe : "
        '
        'lbdistanceaccesscode
        '
        Me.lbdistanceaccesscode.BackColor = System.Drawing.SystemColors.Control
        Me.lbdistanceaccesscode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbdistanceaccesscode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbdistanceaccesscode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbdistanceaccesscode.Location = New System.Drawing.Point(416, 152)
        Me.lbdistanceaccesscode.Name = "lbdistanceaccesscode"
        Me.lbdistanceaccesscode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbdistanceaccesscode.Size = New System.Drawing.Size(33, 17)
        Me.lbdistanceaccesscode.TabIndex = 52
        Me.lbdistanceaccesscode.Text = "0"
        '
        'lblocalaccesscode
        '
        Me.lblocalaccesscode.BackColor = System.Drawing.SystemColors.Control
        Me.lblocalaccesscode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblocalaccesscode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblocalaccesscode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblocalaccesscode.Location = New System.Drawing.Point(416, 120)
        Me.lblocalaccesscode.Name = "lblocalaccesscode"
        Me.lblocalaccesscode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblocalaccesscode.Size = New System.Drawing.Size(33, 17)
        Me.lblocalaccesscode.TabIndex = 51
        Me.lblocalaccesscode.Text = "0"
        '
        'lbcountry
        '
        Me.lbcountry.BackColor = System.Drawing.SystemColors.Control
        Me.lbcountry.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbcountry.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbcountry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbcountry.Location = New System.Drawing.Point(416, 88)
        Me.lbcountry.Name = "lbcountry"
        Me.lbcountry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbcountry.Size = New System.Drawing.Size(33, 17)
        Me.lbcountry.TabIndex = 50
        Me.lbcountry.Text = "33"
        '
        'lbareacode
        '
        Me.lbareacode.BackColor = System.Drawing.SystemColors.Control
        Me.lbareacode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbareacode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbareacode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbareacode.Location = New System.Drawing.Point(416, 56)
        Me.lbareacode.Name = "lbareacode"
        Me.lbareacode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbareacode.Size = New System.Drawing.Size(33, 17)
        Me.lbareacode.TabIndex = 49
        Me.lbareacode.Text = "0"
        '
        'DistanceAccessCode
        '
        Me.DistanceAccessCode.BackColor = System.Drawing.SystemColors.Control
        Me.DistanceAccessCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.DistanceAccessCode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DistanceAccessCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DistanceAccessCode.Location = New System.Drawing.Point(180, 152)
        Me.DistanceAccessCode.Name = "DistanceAccessCode"
        Me.DistanceAccessCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DistanceAccessCode.Size = New System.Drawing.Size(225, 25)
        Me.DistanceAccessCode.TabIndex = 40
        Me.DistanceAccessCode.Text = "#01053#Long Distance Access Code : "
        '
        'LocalAccessCode
        '
        Me.LocalAccessCode.BackColor = System.Drawing.SystemColors.Control
        Me.LocalAccessCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.LocalAccessCode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LocalAccessCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LocalAccessCode.Location = New System.Drawing.Point(180, 120)
        Me.LocalAccessCode.Name = "LocalAccessCode"
        Me.LocalAccessCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LocalAccessCode.Size = New System.Drawing.Size(225, 33)
        Me.LocalAccessCode.TabIndex = 39
        Me.LocalAccessCode.Text = "#01052#Local Access Code : "
        '
        'Country
        '
        Me.Country.BackColor = System.Drawing.SystemColors.Control
        Me.Country.Cursor = System.Windows.Forms.Cursors.Default
        Me.Country.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Country.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Country.Location = New System.Drawing.Point(180, 88)
        Me.Country.Name = "Country"
        Me.Country.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Country.Size = New System.Drawing.Size(225, 33)
        Me.Country.TabIndex = 38
        Me.Country.Text = "#01051#Country : "
        '
        'AreaCode
        '
        Me.AreaCode.BackColor = System.Drawing.SystemColors.Control
        Me.AreaCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.AreaCode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AreaCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AreaCode.Location = New System.Drawing.Point(180, 56)
        Me.AreaCode.Name = "AreaCode"
        Me.AreaCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AreaCode.Size = New System.Drawing.Size(229, 33)
        Me.AreaCode.TabIndex = 37
        Me.AreaCode.Text = "#01050#Area Code : "
        '
        'DialingProperties
        '
        Me.DialingProperties.BackColor = System.Drawing.SystemColors.Control
        Me.DialingProperties.Cursor = System.Windows.Forms.Cursors.Default
        Me.DialingProperties.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DialingProperties.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DialingProperties.Location = New System.Drawing.Point(180, 8)
        Me.DialingProperties.Name = "DialingProperties"
        Me.DialingProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DialingProperties.Size = New System.Drawing.Size(289, 49)
        Me.DialingProperties.TabIndex = 36
        Me.DialingProperties.Text = "#01054#&The window displays the Dialing properties. Please verify the following f" &
    "ields :"
        '
        'fraStepProfile
        '
        Me.fraStepProfile.BackColor = System.Drawing.SystemColors.Control
        Me.fraStepProfile.Controls.Add(Me.grpProfile)
        Me.fraStepProfile.Controls.Add(Me.grpYourInformation)
        Me.fraStepProfile.Controls.Add(Me.Profile)
        Me.fraStepProfile.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraStepProfile.Enabled = False
        Me.fraStepProfile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.fraStepProfile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStepProfile.Location = New System.Drawing.Point(0, 0)
        Me.fraStepProfile.Name = "fraStepProfile"
        Me.fraStepProfile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStepProfile.Size = New System.Drawing.Size(478, 295)
        Me.fraStepProfile.TabIndex = 29
        Me.fraStepProfile.Tag = "2000"
        Me.fraStepProfile.Text = "Profile"
        '
        'grpProfile
        '
        Me.grpProfile.Controls.Add(Me._OptionProfile_3)
        Me.grpProfile.Controls.Add(Me._OptionProfile_2)
        Me.grpProfile.Controls.Add(Me._OptionProfile_1)
        Me.grpProfile.Controls.Add(Me._OptionProfile_0)
        Me.grpProfile.Location = New System.Drawing.Point(152, 111)
        Me.grpProfile.Name = "grpProfile"
        Me.grpProfile.Size = New System.Drawing.Size(320, 158)
        Me.grpProfile.TabIndex = 17
        Me.grpProfile.TabStop = False
        Me.grpProfile.Text = "#01049#Select your application profile"
        '
        '_OptionProfile_3
        '
        Me._OptionProfile_3.BackColor = System.Drawing.SystemColors.Control
        Me._OptionProfile_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptionProfile_3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._OptionProfile_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptionProfile_3.Location = New System.Drawing.Point(8, 119)
        Me._OptionProfile_3.Name = "_OptionProfile_3"
        Me._OptionProfile_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptionProfile_3.Size = New System.Drawing.Size(265, 33)
        Me._OptionProfile_3.TabIndex = 34
        Me._OptionProfile_3.TabStop = True
        Me._OptionProfile_3.Text = "Operator"
        '
        '_OptionProfile_2
        '
        Me._OptionProfile_2.BackColor = System.Drawing.SystemColors.Control
        Me._OptionProfile_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptionProfile_2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._OptionProfile_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptionProfile_2.Location = New System.Drawing.Point(8, 87)
        Me._OptionProfile_2.Name = "_OptionProfile_2"
        Me._OptionProfile_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptionProfile_2.Size = New System.Drawing.Size(273, 33)
        Me._OptionProfile_2.TabIndex = 33
        Me._OptionProfile_2.TabStop = True
        Me._OptionProfile_2.Text = "Team"
        '
        '_OptionProfile_1
        '
        Me._OptionProfile_1.BackColor = System.Drawing.SystemColors.Control
        Me._OptionProfile_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptionProfile_1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._OptionProfile_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptionProfile_1.Location = New System.Drawing.Point(8, 55)
        Me._OptionProfile_1.Name = "_OptionProfile_1"
        Me._OptionProfile_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptionProfile_1.Size = New System.Drawing.Size(289, 33)
        Me._OptionProfile_1.TabIndex = 32
        Me._OptionProfile_1.TabStop = True
        Me._OptionProfile_1.Text = "Pro"
        '
        '_OptionProfile_0
        '
        Me._OptionProfile_0.BackColor = System.Drawing.SystemColors.Control
        Me._OptionProfile_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._OptionProfile_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._OptionProfile_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OptionProfile_0.Location = New System.Drawing.Point(8, 23)
        Me._OptionProfile_0.Name = "_OptionProfile_0"
        Me._OptionProfile_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OptionProfile_0.Size = New System.Drawing.Size(281, 33)
        Me._OptionProfile_0.TabIndex = 31
        Me._OptionProfile_0.TabStop = True
        Me._OptionProfile_0.Text = "Basic"
        '
        'grpYourInformation
        '
        Me.grpYourInformation.Controls.Add(Me.lbIdentification)
        Me.grpYourInformation.Controls.Add(Me.lbIdentificationLabel)
        Me.grpYourInformation.Controls.Add(Me.lbPhoneSetTypeLabel)
        Me.grpYourInformation.Controls.Add(Me.lbPhoneSetType)
        Me.grpYourInformation.Location = New System.Drawing.Point(152, 8)
        Me.grpYourInformation.Name = "grpYourInformation"
        Me.grpYourInformation.Size = New System.Drawing.Size(320, 95)
        Me.grpYourInformation.TabIndex = 16
        Me.grpYourInformation.TabStop = False
        Me.grpYourInformation.Text = "Your information"
        '
        'lbIdentification
        '
        Me.lbIdentification.Location = New System.Drawing.Point(144, 22)
        Me.lbIdentification.Name = "lbIdentification"
        Me.lbIdentification.Size = New System.Drawing.Size(148, 28)
        Me.lbIdentification.TabIndex = 17
        '
        'lbIdentificationLabel
        '
        Me.lbIdentificationLabel.Location = New System.Drawing.Point(8, 22)
        Me.lbIdentificationLabel.Name = "lbIdentificationLabel"
        Me.lbIdentificationLabel.Size = New System.Drawing.Size(138, 28)
        Me.lbIdentificationLabel.TabIndex = 16
        Me.lbIdentificationLabel.Text = "Identification"
        '
        'lbPhoneSetTypeLabel
        '
        Me.lbPhoneSetTypeLabel.Location = New System.Drawing.Point(8, 51)
        Me.lbPhoneSetTypeLabel.Name = "lbPhoneSetTypeLabel"
        Me.lbPhoneSetTypeLabel.Size = New System.Drawing.Size(138, 28)
        Me.lbPhoneSetTypeLabel.TabIndex = 16
        Me.lbPhoneSetTypeLabel.Text = "Type of phone set"
        '
        'lbPhoneSetType
        '
        Me.lbPhoneSetType.Location = New System.Drawing.Point(144, 51)
        Me.lbPhoneSetType.Name = "lbPhoneSetType"
        Me.lbPhoneSetType.Size = New System.Drawing.Size(170, 28)
        Me.lbPhoneSetType.TabIndex = 0
        '
        'Profile
        '
        Me.Profile.BackColor = System.Drawing.SystemColors.Control
        Me.Profile.Cursor = System.Windows.Forms.Cursors.Default
        Me.Profile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Profile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Profile.Location = New System.Drawing.Point(180, 16)
        Me.Profile.Name = "Profile"
        Me.Profile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Profile.Size = New System.Drawing.Size(289, 33)
        Me.Profile.TabIndex = 30
        Me.Profile.Text = "#01049#Select your application profile :"
        '
        'fraStepDefaultPassword
        '
        Me.fraStepDefaultPassword.BackColor = System.Drawing.SystemColors.Control
        Me.fraStepDefaultPassword.Controls.Add(Me.grpDefaultPassword)
        Me.fraStepDefaultPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraStepDefaultPassword.Enabled = False
        Me.fraStepDefaultPassword.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraStepDefaultPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStepDefaultPassword.Location = New System.Drawing.Point(0, 0)
        Me.fraStepDefaultPassword.Name = "fraStepDefaultPassword"
        Me.fraStepDefaultPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStepDefaultPassword.Size = New System.Drawing.Size(484, 295)
        Me.fraStepDefaultPassword.TabIndex = 24
        Me.fraStepDefaultPassword.Text = "Warning_CSTAIP_Manual"
        '
        'grpDefaultPassword
        '
        Me.grpDefaultPassword.Controls.Add(Me.txtConfirmPassword)
        Me.grpDefaultPassword.Controls.Add(Me.txtNewPassword)
        Me.grpDefaultPassword.Controls.Add(Me.chkRememberNewPassword)
        Me.grpDefaultPassword.Controls.Add(Me.lbConfirmPassword)
        Me.grpDefaultPassword.Controls.Add(Me.lbNewPassword)
        Me.grpDefaultPassword.Location = New System.Drawing.Point(152, 8)
        Me.grpDefaultPassword.Name = "grpDefaultPassword"
        Me.grpDefaultPassword.Size = New System.Drawing.Size(320, 144)
        Me.grpDefaultPassword.TabIndex = 71
        Me.grpDefaultPassword.TabStop = False
        Me.grpDefaultPassword.Text = "Please change your password"
        '
        'txtConfirmPassword
        '
        Me.txtConfirmPassword.Location = New System.Drawing.Point(152, 64)
        Me.txtConfirmPassword.Name = "txtConfirmPassword"
        Me.txtConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfirmPassword.Size = New System.Drawing.Size(60, 20)
        Me.txtConfirmPassword.TabIndex = 75
        Me.txtConfirmPassword.Text = ""
        '
        'txtNewPassword
        '
        Me.txtNewPassword.Location = New System.Drawing.Point(152, 32)
        Me.txtNewPassword.Name = "txtNewPassword"
        Me.txtNewPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPassword.Size = New System.Drawing.Size(60, 20)
        Me.txtNewPassword.TabIndex = 74
        Me.txtNewPassword.Text = ""
        '
        'chkRememberNewPassword
        '
        Me.chkRememberNewPassword.Checked = True
        Me.chkRememberNewPassword.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRememberNewPassword.Location = New System.Drawing.Point(8, 98)
        Me.chkRememberNewPassword.Name = "chkRememberNewPassword"
        Me.chkRememberNewPassword.Size = New System.Drawing.Size(296, 24)
        Me.chkRememberNewPassword.TabIndex = 73
        Me.chkRememberNewPassword.Text = "Remember new password"
        '
        'lbConfirmPassword
        '
        Me.lbConfirmPassword.Location = New System.Drawing.Point(8, 64)
        Me.lbConfirmPassword.Name = "lbConfirmPassword"
        Me.lbConfirmPassword.Size = New System.Drawing.Size(153, 28)
        Me.lbConfirmPassword.TabIndex = 72
        Me.lbConfirmPassword.Text = "Confirm password"
        '
        'lbNewPassword
        '
        Me.lbNewPassword.Location = New System.Drawing.Point(8, 32)
        Me.lbNewPassword.Name = "lbNewPassword"
        Me.lbNewPassword.Size = New System.Drawing.Size(152, 23)
        Me.lbNewPassword.TabIndex = 71
        Me.lbNewPassword.Text = "New password"
        '
        'chkRememberPassword
        '
        Me.chkRememberPassword.Checked = True
        Me.chkRememberPassword.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRememberPassword.Location = New System.Drawing.Point(8, 88)
        Me.chkRememberPassword.Name = "chkRememberPassword"
        Me.chkRememberPassword.Size = New System.Drawing.Size(296, 24)
        Me.chkRememberPassword.TabIndex = 77
        Me.chkRememberPassword.Text = "Remember password"
        '
        'txtPhonePassword
        '
        Me.txtPhonePassword.Location = New System.Drawing.Point(152, 56)
        Me.txtPhonePassword.MaxLength = 255
        Me.txtPhonePassword.Name = "txtPhonePassword"
        Me.txtPhonePassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPhonePassword.Size = New System.Drawing.Size(60, 20)
        Me.txtPhonePassword.TabIndex = 76
        Me.txtPhonePassword.Text = ""
        '
        'lbPhonePassword
        '
        Me.lbPhonePassword.Location = New System.Drawing.Point(8, 56)
        Me.lbPhonePassword.Name = "lbPhonePassword"
        Me.lbPhonePassword.Size = New System.Drawing.Size(136, 24)
        Me.lbPhonePassword.TabIndex = 75
        Me.lbPhonePassword.Text = "Phone password"
        Me.lbPhonePassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtIPAddress
        '
        Me.txtIPAddress.Location = New System.Drawing.Point(8, 48)
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(200, 22)
        Me.txtIPAddress.TabIndex = 71
        '
        'grpPbxConnection
        '
        Me.grpPbxConnection.Controls.Add(Me.PortNumberCombo)
        Me.grpPbxConnection.Controls.Add(Me.PortLabel)
        Me.grpPbxConnection.Controls.Add(Me.ConnectionModePicture)
        Me.grpPbxConnection.Controls.Add(Me.cmdIpDetect)
        Me.grpPbxConnection.Controls.Add(Me.txtIPAddress)
        Me.grpPbxConnection.Controls.Add(Me.ConnectionModeCheckBox)
        Me.grpPbxConnection.Controls.Add(Me.cmbLanWanSelect)
        Me.grpPbxConnection.Location = New System.Drawing.Point(152, 8)
        Me.grpPbxConnection.Name = "grpPbxConnection"
        Me.grpPbxConnection.Size = New System.Drawing.Size(320, 128)
        Me.grpPbxConnection.TabIndex = 71
        Me.grpPbxConnection.TabStop = False
        Me.grpPbxConnection.Text = "#01008#PBX connection information"
        '
        'PortNumberCombo
        '
        Me.PortNumberCombo.BackColor = System.Drawing.SystemColors.Window
        Me.PortNumberCombo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PortNumberCombo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PortNumberCombo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PortNumberCombo.Location = New System.Drawing.Point(202, 90)
        Me.PortNumberCombo.Name = "PortNumberCombo"
        Me.PortNumberCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PortNumberCombo.Size = New System.Drawing.Size(104, 22)
        Me.PortNumberCombo.TabIndex = 82
        '
        'PortLabel
        '
        Me.PortLabel.BackColor = System.Drawing.SystemColors.Control
        Me.PortLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.PortLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PortLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PortLabel.Location = New System.Drawing.Point(112, 96)
        Me.PortLabel.Name = "PortLabel"
        Me.PortLabel.Size = New System.Drawing.Size(72, 17)
        Me.PortLabel.TabIndex = 81
        Me.PortLabel.Text = "#08113#Port"
        Me.PortLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ConnectionModePicture
        '
        Me.ConnectionModePicture.Image = CType(resources.GetObject("ConnectionModePicture.Image"), System.Drawing.Image)
        Me.ConnectionModePicture.Location = New System.Drawing.Point(80, 88)
        Me.ConnectionModePicture.Name = "ConnectionModePicture"
        Me.ConnectionModePicture.Size = New System.Drawing.Size(24, 24)
        Me.ConnectionModePicture.TabIndex = 80
        Me.ConnectionModePicture.TabStop = False
        '
        'cmdIpDetect
        '
        Me.cmdIpDetect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdIpDetect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIpDetect.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdIpDetect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdIpDetect.Location = New System.Drawing.Point(232, 49)
        Me.cmdIpDetect.Name = "cmdIpDetect"
        Me.cmdIpDetect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIpDetect.Size = New System.Drawing.Size(73, 21)
        Me.cmdIpDetect.TabIndex = 66
        Me.cmdIpDetect.Text = "#01055#&Detect"
        '
        'ConnectionModeCheckBox
        '
        Me.ConnectionModeCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.ConnectionModeCheckBox.Location = New System.Drawing.Point(8, 91)
        Me.ConnectionModeCheckBox.Name = "ConnectionModeCheckBox"
        Me.ConnectionModeCheckBox.Size = New System.Drawing.Size(72, 24)
        Me.ConnectionModeCheckBox.TabIndex = 83
        Me.ConnectionModeCheckBox.Text = "HTTPS"
        '
        'cmbLanWanSelect
        '
        Me.cmbLanWanSelect.BackColor = System.Drawing.SystemColors.Control
        Me.cmbLanWanSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanWanSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmbLanWanSelect.Location = New System.Drawing.Point(8, 22)
        Me.cmbLanWanSelect.MaxDropDownItems = 2
        Me.cmbLanWanSelect.Name = "cmbLanWanSelect"
        Me.cmbLanWanSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLanWanSelect.Size = New System.Drawing.Size(260, 22)
        Me.cmbLanWanSelect.TabIndex = 16
        '
        'lblPbxIpOrName
        '
        Me.lblPbxIpOrName.BackColor = System.Drawing.Color.Transparent
        Me.lblPbxIpOrName.Location = New System.Drawing.Point(8, 25)
        Me.lblPbxIpOrName.Name = "lblPbxIpOrName"
        Me.lblPbxIpOrName.Size = New System.Drawing.Size(200, 23)
        Me.lblPbxIpOrName.TabIndex = 0
        Me.lblPbxIpOrName.Text = "#01009#PBX name or IP address"
        '
        'fraStepPhoneNumber
        '
        Me.fraStepPhoneNumber.BackColor = System.Drawing.SystemColors.Control
        Me.fraStepPhoneNumber.Controls.Add(Me.lbPhoneNumberMessage)
        Me.fraStepPhoneNumber.Controls.Add(Me.grpPhoneInformation)
        Me.fraStepPhoneNumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraStepPhoneNumber.Enabled = False
        Me.fraStepPhoneNumber.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.fraStepPhoneNumber.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStepPhoneNumber.Location = New System.Drawing.Point(0, 0)
        Me.fraStepPhoneNumber.Name = "fraStepPhoneNumber"
        Me.fraStepPhoneNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStepPhoneNumber.Size = New System.Drawing.Size(478, 295)
        Me.fraStepPhoneNumber.TabIndex = 56
        Me.fraStepPhoneNumber.Text = "Get Line number"
        '
        'lbPhoneNumberMessage
        '
        Me.lbPhoneNumberMessage.BackColor = System.Drawing.SystemColors.Control
        Me.lbPhoneNumberMessage.Location = New System.Drawing.Point(180, 216)
        Me.lbPhoneNumberMessage.Name = "lbPhoneNumberMessage"
        Me.lbPhoneNumberMessage.Size = New System.Drawing.Size(272, 40)
        Me.lbPhoneNumberMessage.TabIndex = 61
        Me.lbPhoneNumberMessage.Visible = False
        '
        'grpPhoneInformation
        '
        Me.grpPhoneInformation.Controls.Add(Me.cmbPhoneNumber)
        Me.grpPhoneInformation.Controls.Add(Me.txtPhonePassword)
        Me.grpPhoneInformation.Controls.Add(Me.lbPhonePassword)
        Me.grpPhoneInformation.Controls.Add(Me.chkRememberPassword)
        Me.grpPhoneInformation.Controls.Add(Me.lbPhoneNumber)
        Me.grpPhoneInformation.Location = New System.Drawing.Point(152, 8)
        Me.grpPhoneInformation.Name = "grpPhoneInformation"
        Me.grpPhoneInformation.Size = New System.Drawing.Size(320, 120)
        Me.grpPhoneInformation.TabIndex = 72
        Me.grpPhoneInformation.TabStop = False
        Me.grpPhoneInformation.Text = "Phone set configuration"
        '
        'cmbPhoneNumber
        '
        Me.cmbPhoneNumber.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPhoneNumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbPhoneNumber.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPhoneNumber.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbPhoneNumber.Location = New System.Drawing.Point(152, 24)
        Me.cmbPhoneNumber.Name = "cmbPhoneNumber"
        Me.cmbPhoneNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbPhoneNumber.Size = New System.Drawing.Size(158, 22)
        Me.cmbPhoneNumber.Sorted = True
        Me.cmbPhoneNumber.TabIndex = 62
        '
        'lbPhoneNumber
        '
        Me.lbPhoneNumber.Location = New System.Drawing.Point(8, 24)
        Me.lbPhoneNumber.Name = "lbPhoneNumber"
        Me.lbPhoneNumber.Size = New System.Drawing.Size(136, 24)
        Me.lbPhoneNumber.TabIndex = 61
        Me.lbPhoneNumber.Text = "Phone number"
        Me.lbPhoneNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkWithoutCS
        '
        Me.chkWithoutCS.Location = New System.Drawing.Point(200, 256)
        Me.chkWithoutCS.Name = "chkWithoutCS"
        Me.chkWithoutCS.Size = New System.Drawing.Size(248, 16)
        Me.chkWithoutCS.TabIndex = 5
        Me.chkWithoutCS.Text = "#08500#Do not use Central Services"
        Me.chkWithoutCS.Visible = False
        '
        'fraStepIntro
        '
        Me.fraStepIntro.BackColor = System.Drawing.SystemColors.Control
        Me.fraStepIntro.Controls.Add(Me.lbIntro)
        Me.fraStepIntro.Controls.Add(Me._lblStep_0)
        Me.fraStepIntro.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraStepIntro.Enabled = False
        Me.fraStepIntro.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.fraStepIntro.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStepIntro.Location = New System.Drawing.Point(152, 0)
        Me.fraStepIntro.Name = "fraStepIntro"
        Me.fraStepIntro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStepIntro.Size = New System.Drawing.Size(477, 295)
        Me.fraStepIntro.TabIndex = 5
        Me.fraStepIntro.Tag = "1000"
        Me.fraStepIntro.Text = "Introduction Screen"
        '
        'lbIntro
        '
        Me.lbIntro.BackColor = System.Drawing.SystemColors.Control
        Me.lbIntro.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbIntro.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbIntro.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbIntro.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbIntro.Location = New System.Drawing.Point(180, 105)
        Me.lbIntro.Name = "lbIntro"
        Me.lbIntro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbIntro.Size = New System.Drawing.Size(264, 171)
        Me.lbIntro.TabIndex = 15
        '
        '_lblStep_0
        '
        Me._lblStep_0.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_0.Font = New System.Drawing.Font("Arial", 8.0!)
        Me._lblStep_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._lblStep_0.Location = New System.Drawing.Point(180, 14)
        Me._lblStep_0.Name = "_lblStep_0"
        Me._lblStep_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_0.Size = New System.Drawing.Size(264, 80)
        Me._lblStep_0.TabIndex = 6
        Me._lblStep_0.Tag = "1001"
        '
        'imgWizard
        '
        Me.imgWizard.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.imgWizard.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgWizard.Image = CType(resources.GetObject("imgWizard.Image"), System.Drawing.Image)
        Me.imgWizard.Location = New System.Drawing.Point(14, 14)
        Me.imgWizard.Name = "imgWizard"
        Me.imgWizard.Size = New System.Drawing.Size(124, 262)
        Me.imgWizard.TabIndex = 16
        Me.imgWizard.TabStop = False
        '
        'fraStepIP
        '
        Me.fraStepIP.BackColor = System.Drawing.SystemColors.Control
        Me.fraStepIP.Controls.Add(Me.grpPbxConnection)
        Me.fraStepIP.Controls.Add(Me.grpStartupOptions)
        Me.fraStepIP.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraStepIP.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.fraStepIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStepIP.Location = New System.Drawing.Point(0, 0)
        Me.fraStepIP.Name = "fraStepIP"
        Me.fraStepIP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStepIP.Size = New System.Drawing.Size(478, 295)
        Me.fraStepIP.TabIndex = 9
        Me.fraStepIP.Tag = "2004"
        Me.fraStepIP.Text = "Warning_CSTAIP_not_found"
        '
        'grpStartupOptions
        '
        Me.grpStartupOptions.Controls.Add(Me.chkLaunchMinimized)
        Me.grpStartupOptions.Controls.Add(Me.chkLaunchAtPCStartup)
        Me.grpStartupOptions.Controls.Add(Me.chkEasyLocationSwitch)
        Me.grpStartupOptions.Location = New System.Drawing.Point(152, 144)
        Me.grpStartupOptions.Name = "grpStartupOptions"
        Me.grpStartupOptions.Size = New System.Drawing.Size(320, 133)
        Me.grpStartupOptions.TabIndex = 71
        Me.grpStartupOptions.TabStop = False
        Me.grpStartupOptions.Text = "Startup options"
        '
        'chkLaunchMinimized
        '
        Me.chkLaunchMinimized.Checked = True
        Me.chkLaunchMinimized.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLaunchMinimized.Location = New System.Drawing.Point(8, 56)
        Me.chkLaunchMinimized.Name = "chkLaunchMinimized"
        Me.chkLaunchMinimized.Size = New System.Drawing.Size(280, 24)
        Me.chkLaunchMinimized.TabIndex = 1
        Me.chkLaunchMinimized.Text = "Launch minimized"
        '
        'chkLaunchAtPCStartup
        '
        Me.chkLaunchAtPCStartup.Checked = True
        Me.chkLaunchAtPCStartup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLaunchAtPCStartup.Location = New System.Drawing.Point(8, 24)
        Me.chkLaunchAtPCStartup.Name = "chkLaunchAtPCStartup"
        Me.chkLaunchAtPCStartup.Size = New System.Drawing.Size(280, 24)
        Me.chkLaunchAtPCStartup.TabIndex = 0
        Me.chkLaunchAtPCStartup.Text = "Launch PIMphony at startup"
        '
        'chkEasyLocationSwitch
        '
        Me.chkEasyLocationSwitch.Checked = True
        Me.chkEasyLocationSwitch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEasyLocationSwitch.Location = New System.Drawing.Point(8, 88)
        Me.chkEasyLocationSwitch.Name = "chkEasyLocationSwitch"
        Me.chkEasyLocationSwitch.Size = New System.Drawing.Size(280, 24)
        Me.chkEasyLocationSwitch.TabIndex = 2
        Me.chkEasyLocationSwitch.Text = "Easy Location Switching"
        '
        'fraStepFinish
        '
        Me.fraStepFinish.BackColor = System.Drawing.SystemColors.Control
        Me.fraStepFinish.Controls.Add(Me.lbfinishsettings)
        Me.fraStepFinish.Controls.Add(Me.lbfinish1)
        Me.fraStepFinish.Controls.Add(Me.lbFinish)
        Me.fraStepFinish.Controls.Add(Me._lblStep_5)
        Me.fraStepFinish.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraStepFinish.Enabled = False
        Me.fraStepFinish.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.fraStepFinish.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStepFinish.Location = New System.Drawing.Point(0, 0)
        Me.fraStepFinish.Name = "fraStepFinish"
        Me.fraStepFinish.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStepFinish.Size = New System.Drawing.Size(478, 295)
        Me.fraStepFinish.TabIndex = 11
        Me.fraStepFinish.Tag = "3000"
        Me.fraStepFinish.Text = "Finished!"
        '
        'lbfinishsettings
        '
        Me.lbfinishsettings.BackColor = System.Drawing.SystemColors.Control
        Me.lbfinishsettings.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbfinishsettings.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbfinishsettings.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbfinishsettings.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbfinishsettings.Location = New System.Drawing.Point(180, 136)
        Me.lbfinishsettings.Name = "lbfinishsettings"
        Me.lbfinishsettings.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbfinishsettings.Size = New System.Drawing.Size(265, 140)
        Me.lbfinishsettings.TabIndex = 28
        '
        'lbfinish1
        '
        Me.lbfinish1.BackColor = System.Drawing.SystemColors.Control
        Me.lbfinish1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbfinish1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbfinish1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbfinish1.Location = New System.Drawing.Point(180, 104)
        Me.lbfinish1.Name = "lbfinish1"
        Me.lbfinish1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbfinish1.Size = New System.Drawing.Size(233, 25)
        Me.lbfinish1.TabIndex = 27
        Me.lbfinish1.Text = "#01013#To save these settings, click Finish."
        '
        'lbFinish
        '
        Me.lbFinish.BackColor = System.Drawing.SystemColors.Control
        Me.lbFinish.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbFinish.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lbFinish.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbFinish.Location = New System.Drawing.Point(180, 40)
        Me.lbFinish.Name = "lbFinish"
        Me.lbFinish.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbFinish.Size = New System.Drawing.Size(268, 56)
        Me.lbFinish.TabIndex = 26
        '
        '_lblStep_5
        '
        Me._lblStep_5.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_5.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStep_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._lblStep_5.Location = New System.Drawing.Point(180, 14)
        Me._lblStep_5.Name = "_lblStep_5"
        Me._lblStep_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_5.Size = New System.Drawing.Size(200, 20)
        Me._lblStep_5.TabIndex = 12
        Me._lblStep_5.Tag = "3001"
        Me._lblStep_5.Text = "#01011#Congratulations"
        '
        'fraStepBadIP
        '
        Me.fraStepBadIP.BackColor = System.Drawing.SystemColors.Control
        Me.fraStepBadIP.Controls.Add(Me.ModeRestreintTitre)
        Me.fraStepBadIP.Controls.Add(Me.ModeRestreintTexte)
        Me.fraStepBadIP.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraStepBadIP.Enabled = False
        Me.fraStepBadIP.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.fraStepBadIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStepBadIP.Location = New System.Drawing.Point(0, 0)
        Me.fraStepBadIP.Name = "fraStepBadIP"
        Me.fraStepBadIP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStepBadIP.Size = New System.Drawing.Size(478, 295)
        Me.fraStepBadIP.TabIndex = 56
        Me.fraStepBadIP.Text = "Warning Central Services"
        '
        'ModeRestreintTitre
        '
        Me.ModeRestreintTitre.BackColor = System.Drawing.Color.Transparent
        Me.ModeRestreintTitre.Cursor = System.Windows.Forms.Cursors.Default
        Me.ModeRestreintTitre.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModeRestreintTitre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ModeRestreintTitre.Location = New System.Drawing.Point(184, 14)
        Me.ModeRestreintTitre.Name = "ModeRestreintTitre"
        Me.ModeRestreintTitre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ModeRestreintTitre.Size = New System.Drawing.Size(268, 66)
        Me.ModeRestreintTitre.TabIndex = 59
        '
        'ModeRestreintTexte
        '
        Me.ModeRestreintTexte.Location = New System.Drawing.Point(184, 100)
        Me.ModeRestreintTexte.Name = "ModeRestreintTexte"
        Me.ModeRestreintTexte.Size = New System.Drawing.Size(264, 88)
        Me.ModeRestreintTexte.TabIndex = 58
        '
        'picNav
        '
        Me.picNav.BackColor = System.Drawing.SystemColors.Control
        Me.picNav.Controls.Add(Me.cmdNavFinish)
        Me.picNav.Controls.Add(Me.cmdNavNext)
        Me.picNav.Controls.Add(Me.cmdNavBack)
        Me.picNav.Controls.Add(Me.cmdNavCancel)
        Me.picNav.Controls.Add(Me._Line1_1)
        Me.picNav.Controls.Add(Me._Line1_0)
        Me.picNav.Cursor = System.Windows.Forms.Cursors.Default
        Me.picNav.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picNav.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.picNav.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picNav.Location = New System.Drawing.Point(0, 299)
        Me.picNav.Name = "picNav"
        Me.picNav.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picNav.Size = New System.Drawing.Size(477, 38)
        Me.picNav.TabIndex = 0
        '
        'cmdNavFinish
        '
        Me.cmdNavFinish.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNavFinish.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNavFinish.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNavFinish.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNavFinish.Location = New System.Drawing.Point(391, 8)
        Me.cmdNavFinish.Name = "cmdNavFinish"
        Me.cmdNavFinish.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNavFinish.Size = New System.Drawing.Size(80, 22)
        Me.cmdNavFinish.TabIndex = 2
        Me.cmdNavFinish.Tag = "104"
        Me.cmdNavFinish.Text = "#01017#&Finish"
        '
        'cmdNavNext
        '
        Me.cmdNavNext.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNavNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNavNext.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNavNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNavNext.Location = New System.Drawing.Point(303, 8)
        Me.cmdNavNext.Name = "cmdNavNext"
        Me.cmdNavNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNavNext.Size = New System.Drawing.Size(80, 22)
        Me.cmdNavNext.TabIndex = 1
        Me.cmdNavNext.Tag = "103"
        Me.cmdNavNext.Text = "#01016#&Next >"
        '
        'cmdNavBack
        '
        Me.cmdNavBack.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNavBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNavBack.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNavBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNavBack.Location = New System.Drawing.Point(215, 8)
        Me.cmdNavBack.Name = "cmdNavBack"
        Me.cmdNavBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNavBack.Size = New System.Drawing.Size(80, 22)
        Me.cmdNavBack.TabIndex = 4
        Me.cmdNavBack.Tag = "102"
        Me.cmdNavBack.Text = "#01015#&Back"
        '
        'cmdNavCancel
        '
        Me.cmdNavCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNavCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNavCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdNavCancel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNavCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNavCancel.Location = New System.Drawing.Point(127, 8)
        Me.cmdNavCancel.Name = "cmdNavCancel"
        Me.cmdNavCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNavCancel.Size = New System.Drawing.Size(80, 22)
        Me.cmdNavCancel.TabIndex = 3
        Me.cmdNavCancel.Tag = "101"
        Me.cmdNavCancel.Text = "#01014#Cancel"
        '
        '_Line1_1
        '
        Me._Line1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me._Line1_1.Location = New System.Drawing.Point(8, 0)
        Me._Line1_1.Name = "_Line1_1"
        Me._Line1_1.Size = New System.Drawing.Size(461, 1)
        Me._Line1_1.TabIndex = 5
        '
        '_Line1_0
        '
        Me._Line1_0.BackColor = System.Drawing.Color.White
        Me._Line1_0.Location = New System.Drawing.Point(8, 1)
        Me._Line1_0.Name = "_Line1_0"
        Me._Line1_0.Size = New System.Drawing.Size(461, 1)
        Me._Line1_0.TabIndex = 6
        '
        'ConnectionModeImageList
        '
        Me.ConnectionModeImageList.ImageSize = New System.Drawing.Size(24, 23)
        Me.ConnectionModeImageList.ImageStream = CType(resources.GetObject("ConnectionModeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ConnectionModeImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmWizard
        '
        Me.AcceptButton = Me.cmdNavNext
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdNavCancel
        Me.ClientSize = New System.Drawing.Size(477, 337)
        Me.ControlBox = False
        Me.Controls.Add(Me.imgWizard)
        Me.Controls.Add(Me.picNav)
        Me.Controls.Add(Me.fraStepIntro)
        Me.Controls.Add(Me.fraStepIP)
        Me.Controls.Add(Me.fraStepFinish)
        Me.Controls.Add(Me.fraStepDialingProperties)
        Me.Controls.Add(Me.fraStepProfile)
        Me.Controls.Add(Me.fraStepDefaultPassword)
        Me.Controls.Add(Me.fraStepBadIP)
        Me.Controls.Add(Me.fraStepPhoneNumber)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(131, 121)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWizard"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "10"
        Me.Text = "PIMphony configuration wizard"
        Me.fraStepDialingProperties.ResumeLayout(False)
        Me.fraStepProfile.ResumeLayout(False)
        Me.grpProfile.ResumeLayout(False)
        Me.grpYourInformation.ResumeLayout(False)
        Me.fraStepDefaultPassword.ResumeLayout(False)
        Me.grpDefaultPassword.ResumeLayout(False)
        Me.grpPbxConnection.ResumeLayout(False)
        Me.fraStepPhoneNumber.ResumeLayout(False)
        Me.grpPhoneInformation.ResumeLayout(False)
        Me.fraStepIntro.ResumeLayout(False)
        Me.fraStepIP.ResumeLayout(False)
        Me.grpStartupOptions.ResumeLayout(False)
        Me.fraStepFinish.ResumeLayout(False)
        Me.fraStepBadIP.ResumeLayout(False)
        Me.picNav.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
