' Declares the controls, constants and state of a setup wizard form, along with a constructor that
' may register the new instance as a shared default and a Dispose override that releases the
' form's component container. The step constants name eight wizard pages numbered 0 through 7. The
' fields hold the values those pages gather, including phone set number and password, IP
' addresses, directory server settings and dialing properties. Many fields are Public, so other
' code reads or sets them directly on the form instance.
Option Strict Off
Option Explicit On
Imports AocCS.Csta
Imports aocCommon
Imports AocCS

Partial Friend Class frmWizard
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' WithEvents lets handler methods attach to these controls through Handles clauses.
	''' </summary>
	Public WithEvents cmdDialingProperties As System.Windows.Forms.Button
	Public WithEvents lbprefixepbx As System.Windows.Forms.Label
	Public WithEvents PrefixePbx As System.Windows.Forms.Label
	Public WithEvents lbdistanceaccesscode As System.Windows.Forms.Label
	Public WithEvents lblocalaccesscode As System.Windows.Forms.Label
	Public WithEvents lbcountry As System.Windows.Forms.Label
	Public WithEvents lbareacode As System.Windows.Forms.Label
	Public WithEvents DistanceAccessCode As System.Windows.Forms.Label
	Public WithEvents LocalAccessCode As System.Windows.Forms.Label
	Public WithEvents Country As System.Windows.Forms.Label
	Public WithEvents AreaCode As System.Windows.Forms.Label
	Public WithEvents DialingProperties As System.Windows.Forms.Label
	Public WithEvents _OptionProfile_3 As System.Windows.Forms.RadioButton
	Public WithEvents _OptionProfile_2 As System.Windows.Forms.RadioButton
	Public WithEvents _OptionProfile_1 As System.Windows.Forms.RadioButton
	Public WithEvents _OptionProfile_0 As System.Windows.Forms.RadioButton
	Public WithEvents Profile As System.Windows.Forms.Label
	Public WithEvents lbIntro As System.Windows.Forms.Label
	Public WithEvents _lblStep_0 As System.Windows.Forms.Label
	Public WithEvents lbfinishsettings As System.Windows.Forms.Label
	Public WithEvents lbfinish1 As System.Windows.Forms.Label
	Public WithEvents lbFinish As System.Windows.Forms.Label
	Public WithEvents _lblStep_5 As System.Windows.Forms.Label
	Public WithEvents _Line1_1 As System.Windows.Forms.Label
	Public WithEvents _Line1_0 As System.Windows.Forms.Label
	Public WithEvents ModeRestreintTexte As System.Windows.Forms.Label
	Public WithEvents ModeRestreintTitre As System.Windows.Forms.Label
	Public WithEvents picNav As System.Windows.Forms.Panel
	Public WithEvents cmdNavCancel As System.Windows.Forms.Button
	Public WithEvents cmdNavFinish As System.Windows.Forms.Button
	Public WithEvents cmdNavNext As System.Windows.Forms.Button
	Public WithEvents cmdNavBack As System.Windows.Forms.Button
	Public WithEvents chkWithoutCS As System.Windows.Forms.CheckBox
    Friend WithEvents ConnectionModeImageList As System.Windows.Forms.ImageList
    Friend WithEvents grpPhoneInformation As System.Windows.Forms.GroupBox
    Friend WithEvents grpPbxConnection As System.Windows.Forms.GroupBox
    Friend WithEvents lblPbxIpOrName As System.Windows.Forms.Label
    Friend WithEvents ConnectionModePicture As System.Windows.Forms.PictureBox
    Public WithEvents PortLabel As System.Windows.Forms.Label
    Public WithEvents PortNumberCombo As System.Windows.Forms.ComboBox
#End Region

	''' <summary>
	''' Shared default instance, assigned at most once, by the first constructor call that finds it
	''' still Nothing and meets one of the two conditions below.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmWizard
	Private Shared m_InitializingDefInstance As Boolean

	''' <summary>
	''' Page identifiers, with mnCurStep holding the current one; STEP_BAD_IP (2) sits between the
	''' IP step (1) and the phone number step (3).
	''' </summary>
	Private Const STEP_INTRO As Short = 0
	Private Const STEP_IP As Short = 1
	Private Const STEP_BAD_IP As Short = 2
	Private Const STEP_PHONE_NUMBER As Short = 3
	Private Const STEP_DEFAULT_PASSWORD As Short = 4
	Private Const STEP_PROFILE As Short = 5
	Private Const STEP_DIALING_PROPERTIES As Short = 6
	Private Const STEP_FINISH As Short = 7
	Private Const DIR_BACK As Short = 1
	Private Const DIR_NEXT As Short = 2
	Private Const PASSWORD_LENGTH As Short = 4
	Private Const LORMEVAN_PHONE_ID As String = "LORMEVAN - "
	Private Const LORMEVAN_PROVIDER As String = "Lormevan TAPI Service Provider"
	Private Const REG_KEY_IP_PROVIDER As String = "Software\Lormevan\TSpi_CSTA\Provider"
	Private Const REG_KEY_IP_ABERS_OFF As String = "AbersOff"
	Private Const MODULE_NAME As String = "frmWizard."

	''' <summary>
	''' Holds one of the STEP_ constants above.
	''' </summary>
	Private mnCurStep As Short
	Private mbHelpStarted As Boolean
	Private mbFinishOK As Boolean
	Private mvarIPLANAutodetect As Boolean
	Private mvarIPLANcount As Integer
	Public mvarLdapHost As String
	Public mvarLdapBase As String
	Public mvarLdapPort As String
	Public mvarLdapLogin As String
	Public mvarLdapPassword As String
	Public mvarLdapShowPath As String
	Public mvarLdapShowApplication As String
	Public mvarPIMserverAdd As String
	Public mvarbFileIniExist As Boolean
	Public mvarbIsWizConfigured As Boolean
	Public mvarPhoneSetNumber As String = ""
	Public mvarPhoneSetPassword As String = ""
	Public mvarbRememberPassword As Boolean = True
	Public mvarCSTAIPAdd As String = ""
	Public mvarIPLANAdd As String = ""
	Public mvarIP_EDN As String
	Public mvarbIsPhoneSet As Boolean = False
	Public mvarbIsProfileReadFromIni As Boolean = False
	Public mvarCCC As String
	Public mvarProfile As String
	Public oRegObj As CRegSettings
	Private mvarAreaCode As String
	Private mvarCountry As String
	Private mvarOutsideAccess As String
	Private mvarLongDistanceAccess As String
	Private mvarOutsidePbxPrefixe As String
	Public UserCS As AocCS.CSUser
	Private mvarstrLastLogin As String
	''' <summary>
	''' The stack is created as the instance initializes, so it starts out non-Nothing and empty.
	''' </summary>
	Private StepStack As System.Collections.Stack = New System.Collections.Stack
	Private PhoneNumber As String
	Private objTapi As tapi3lib.TAPI
	Private aocWzObjAct As ACTTLLib.ACT
	Private aocWzObjExt As ACTTLLib.ExtensionItem
	Private tapi3Flag As Boolean = False
	Private myUseCS As cCSProperty = New cCSProperty("Software\Lormevan\4902\AOCPhone\Settings", "CSUse", True)

	''' <summary>
	''' NONE is -1, which lies outside the 0 to 2 index range of the arrays below, so it must not be
	''' used to index them.
	''' </summary>
	Private Const LAN As Integer = 0
	Private Const WAN As Integer = 1
	Private Const NONE As Integer = -1

	''' <summary>
	''' In Visual Basic the bound 2 gives indexes 0 through 2, so each array holds three strings,
	''' and each string starts as Nothing.
	''' </summary>
	Private strIPAddress(2) As String
	Private strEasySwitching_Port(2) As String
	Private strEasySwitching_Secure(2) As String
	''' <summary>
	''' Starts at 0, which is the same value as LAN.
	''' </summary>
	Private IPAddressSelection As Integer = 0

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		' Only an instance constructed while no default exists can become the default; later
		' constructions leave it unchanged.
		If m_vb6FormDefInstance Is Nothing Then
			' When the shared flag is set, this instance becomes the default without checking the
			' entry point.
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					' The instance becomes the default when its type declares the assembly's entry
					' point. In a library assembly EntryPoint is Nothing, so this line throws; the
					' empty Catch absorbs the exception and the default stays unset.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Contained components are disposed only on the explicit Dispose path, where Disposing is
		' True, and not when the call comes from finalization.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call runs whatever the value of Disposing, so the form's own resources are
		' always released.
		MyBase.Dispose(Disposing)
	End Sub

End Class
