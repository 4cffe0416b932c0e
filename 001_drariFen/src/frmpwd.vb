' Login dialog for Central Services. The constructor prefills the login name from a stored
' setting. The Load handler localizes the caption and hides the option to proceed without Central
' Services. The text-change handlers then keep OK enabled only while a login is entered and the
' password has at least ValidPwdLen characters.
Option Strict Off
Option Explicit On
Partial Public Class frmpwd
	''' <summary>
	''' Minimum password length: with login "abc", the password "123" keeps OK disabled and "1234"
	''' enables it.
	''' </summary>
	Const ValidPwdLen As Integer = 4
	
	Public Sub New()
		MyBase.New()
		
		Dim pUse As cCSProperty
        Dim pLogin As cCSProperty

		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		'Add any initialization after the InitializeComponent() call
        pUse = New cCSProperty("Software\Lormevan\4902\AOCPhone\Settings", "CSUse", True)
		pLogin = New cCSProperty("Software\Lormevan\4902\AOCPhone\Settings", "CSLogin", True)
		
		' OK starts disabled because the password box is still empty, so the rule in the
		' TextChanged handlers would give the same result.
		cmdOK.Enabled = False
		
		pUse.ReadReg()
		pLogin.ReadReg()
		' The login box is prefilled from pLogin's RegValueData after ReadReg.
		txtlogin.Text = pLogin.RegValueData
		
		
	End Sub
	
	Private Sub frmpwd_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		If (Not SubMain.mvarPhoneResObj Is Nothing) Then
			mvarPhoneResObj.RefreshForm(Me)
			'UPGRADE_WARNING: Couldn't resolve default property of object mvarPhoneResObj.GetString(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Me.Text = localize.ReplaceHolders(mvarPhoneResObj.GetString("#05512#Central Services login"))
		End If
		
		' The without-CS checkbox is hidden and disabled here, so the user cannot toggle it on the
		' form as loaded.
		grpauthenticate.Text = ""
		chkWithoutCS.Visible = False
		chkWithoutCS.Enabled = False
		
		Me.Height = 155
		' With a prefilled login, focus goes straight to the password box, whose GotFocus handler
		' selects its text.
		If Len(Trim(txtlogin.Text)) > 0 Then
			txtpwd.Focus()
		End If
		
	End Sub
	
    Private Sub chkWithoutCS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWithoutCS.CheckedChanged


        cmdOK.Enabled = True
        If chkWithoutCS.Checked Then
            txtlogin.Enabled = False
            txtpwd.Enabled = False
            cmdOK.Enabled = True
        Else
            txtlogin.Enabled = True
            txtpwd.Enabled = True
            ' Unchecking reapplies the same rule that the TextChanged handlers use.
            If Len(txtlogin.Text) <= 0 Or Len(txtpwd.Text) < ValidPwdLen Then
                cmdOK.Enabled() = False
            End If
        End If


    End Sub
	
    Private Sub txtlogin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtlogin.TextChanged


        ' Either an empty login or a password shorter than ValidPwdLen disables OK, and Or
        ' evaluates both lengths every time.
        If Len(txtlogin.Text) <= 0 Or Len(txtpwd.Text) < ValidPwdLen Then
            cmdOK.Enabled = False
        Else
            cmdOK.Enabled = True
        End If


    End Sub
	
    Private Sub txtpwd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtpwd.TextChanged


        If Len(txtlogin.Text) <= 0 Or Len(txtpwd.Text) < ValidPwdLen Then
            cmdOK.Enabled = False
        Else
            cmdOK.Enabled = True
        End If


    End Sub
	
	Private Sub frmpwd_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.TextChanged
		
	End Sub
	
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

    End Sub
	
    Private Sub txtpwd_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtpwd.GotFocus
		' Selecting all the text lets new typing replace any existing password.
		txtpwd.SelectAll() 



    End Sub
End Class
