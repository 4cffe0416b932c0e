<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmWaitMsg
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents lbWaitMsgCustom As System.Windows.Forms.Label
	Public WithEvents lbWaitMsg As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWaitMsg))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ToolTip1.Active = True
		Me.lbWaitMsgCustom = New System.Windows.Forms.Label
		Me.lbWaitMsg = New System.Windows.Forms.Label
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Text = "PIMphony Configuration Wizard"
		Me.ClientSize = New System.Drawing.Size(314, 111)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.ControlBox = False
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmWaitMsg"
		Me.lbWaitMsgCustom.Size = New System.Drawing.Size(273, 25)
		Me.lbWaitMsgCustom.Location = New System.Drawing.Point(24, 64)
		Me.lbWaitMsgCustom.TabIndex = 1
		Me.lbWaitMsgCustom.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbWaitMsgCustom.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lbWaitMsgCustom.BackColor = System.Drawing.SystemColors.Control
		Me.lbWaitMsgCustom.Enabled = True
		Me.lbWaitMsgCustom.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbWaitMsgCustom.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbWaitMsgCustom.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbWaitMsgCustom.UseMnemonic = True
		Me.lbWaitMsgCustom.Visible = True
		Me.lbWaitMsgCustom.AutoSize = False
		Me.lbWaitMsgCustom.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lbWaitMsgCustom.Name = "lbWaitMsgCustom"
		Me.lbWaitMsg.Text = "Please wait while the wizard is setting your configuration..."
		Me.lbWaitMsg.Size = New System.Drawing.Size(273, 33)
		Me.lbWaitMsg.Location = New System.Drawing.Point(24, 16)
		Me.lbWaitMsg.TabIndex = 0
		Me.lbWaitMsg.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbWaitMsg.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lbWaitMsg.BackColor = System.Drawing.SystemColors.Control
		Me.lbWaitMsg.Enabled = True
		Me.lbWaitMsg.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbWaitMsg.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbWaitMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbWaitMsg.UseMnemonic = True
		Me.lbWaitMsg.Visible = True
		Me.lbWaitMsg.AutoSize = False
		Me.lbWaitMsg.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lbWaitMsg.Name = "lbWaitMsg"
		Me.Controls.Add(lbWaitMsgCustom)
		Me.Controls.Add(lbWaitMsg)
	End Sub
#End Region 
End Class
