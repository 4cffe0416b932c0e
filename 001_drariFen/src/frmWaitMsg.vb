Option Strict Off
Option Explicit On
Partial Friend Class frmWaitMsg
	Inherits System.Windows.Forms.Form
	
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		InitializeComponent()
	End Sub
	
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmWaitMsg
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmWaitMsg
		Get
			' A disposed default instance is replaced, so DefInstance after the form closes
			' returns a new form.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				' The flag makes the constructor adopt this new form as the default instance.
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmWaitMsg
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmWaitMsg)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 
	
	Private Sub frmWaitMsg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        SetFontChartset(Me)
        'display the frmWaitMsg form
        Me.Show()
        'refresh the frmWaitMsg form
        Me.Refresh()
	End Sub
	
	''' <summary>
	''' Refresh repaints at once instead of waiting for the message loop, so each progress line
	''' shows while the wizard keeps working.
	''' </summary>
	Public Sub SetCaption(ByRef strMsg As String)
        'change caption of the lbWaitMsgCustom label
		lbWaitMsgCustom.Text = strMsg
        'refresh the frmWaitMsg form
        Me.Refresh()
	End Sub
End Class
