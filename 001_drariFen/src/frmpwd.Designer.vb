Option Strict Off
Option Explicit On
Partial Class frmpwd
	Inherits System.Windows.Forms.Form

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso Not components Is Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer
    Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents lblogin As System.Windows.Forms.Label
    Friend WithEvents txtlogin As System.Windows.Forms.TextBox
    Friend WithEvents txtpwd As System.Windows.Forms.TextBox
    Friend WithEvents lbpwd As System.Windows.Forms.Label
	Friend WithEvents grpauthenticate As System.Windows.Forms.GroupBox
	Friend WithEvents chkWithoutCS As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtlogin = New System.Windows.Forms.TextBox()
        Me.txtpwd = New System.Windows.Forms.TextBox()
        Me.lblogin = New System.Windows.Forms.Label()
        Me.lbpwd = New System.Windows.Forms.Label()
        Me.chkWithoutCS = New System.Windows.Forms.CheckBox()
        Me.grpauthenticate = New System.Windows.Forms.GroupBox()
        Me.grpauthenticate.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(112, 125)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(73, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "#01302#OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(200, 125)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "#01303#Cancel"
        '
        'txtlogin
        '
        Me.txtlogin.Location = New System.Drawing.Point(152, 16)
        Me.txtlogin.Name = "txtlogin"
        Me.txtlogin.Size = New System.Drawing.Size(104, 20)
        Me.txtlogin.TabIndex = 0
        Me.txtlogin.Text = ""
        '
        'txtpwd
        '
        Me.txtpwd.Location = New System.Drawing.Point(152, 48)
        Me.txtpwd.MaxLength = 4
        Me.txtpwd.Name = "txtpwd"
        Me.txtpwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtpwd.Size = New System.Drawing.Size(104, 20)
        Me.txtpwd.TabIndex = 1
        Me.txtpwd.Text = ""
        '
        'lblogin
        '
        Me.lblogin.Location = New System.Drawing.Point(8, 16)
        Me.lblogin.Name = "lblogin"
        Me.lblogin.Size = New System.Drawing.Size(136, 24)
        Me.lblogin.TabIndex = 4
        Me.lblogin.Text = "#01231#Phone Number:"
        Me.lblogin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbpwd
        '
        Me.lbpwd.Location = New System.Drawing.Point(8, 48)
        Me.lbpwd.Name = "lbpwd"
        Me.lbpwd.Size = New System.Drawing.Size(136, 24)
        Me.lbpwd.TabIndex = 3
        Me.lbpwd.Text = "#05305#Password:"
        Me.lbpwd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkWithoutCS
        '
        Me.chkWithoutCS.Location = New System.Drawing.Point(8, 80)
        Me.chkWithoutCS.Name = "chkWithoutCS"
        Me.chkWithoutCS.Size = New System.Drawing.Size(248, 16)
        Me.chkWithoutCS.TabIndex = 5
        Me.chkWithoutCS.Text = "#08500#Do not use Central Services"
        '
        'grpauthenticate
        '
        Me.grpauthenticate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpauthenticate.Controls.Add(Me.txtlogin)
        Me.grpauthenticate.Controls.Add(Me.lblogin)
        Me.grpauthenticate.Controls.Add(Me.txtpwd)
        Me.grpauthenticate.Controls.Add(Me.lbpwd)
        Me.grpauthenticate.Controls.Add(Me.chkWithoutCS)
        Me.grpauthenticate.Location = New System.Drawing.Point(8, 8)
        Me.grpauthenticate.Name = "grpauthenticate"
        Me.grpauthenticate.Size = New System.Drawing.Size(264, 112)
        Me.grpauthenticate.TabIndex = 0
        Me.grpauthenticate.TabStop = False
        Me.grpauthenticate.Text = "#05319#Please Enter Your Password"
        '
        'frmpwd
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(282, 159)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.grpauthenticate)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmpwd"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.grpauthenticate.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
