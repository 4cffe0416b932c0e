' A selection dialog whose caller reads the chosen lstIPAdds entry through GetSelectedIPAdd and
' learns through bIsUnload whether the user cancelled. DefInstance lazily creates one shared form
' and builds a new one once the old one is disposed. When the form loads, its captions come from
' mvarResObj when that is set, and gbIsVOIP picks the title.
Option Strict Off
Option Explicit On
Partial Friend Class frmEditSettings

    Private Shared m_vb6FormDefInstance As frmEditSettings
    Private Shared m_InitializingDefInstance As Boolean

    Private strSelectedIPAdd As String
    Private bIsUnloadfrm As Boolean

    Public Sub New()
        MyBase.New()
        ' The form records itself as the default instance only while DefInstance is constructing
        ' it, or when its type declares the entry point; any exception from that reflection check
        ' is ignored.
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
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Shared Property DefInstance() As frmEditSettings
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag is set around construction so the constructor stores this new instance
                ' as the default.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmEditSettings()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmEditSettings)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Public Function bIsUnload() As Boolean
        bIsUnload = bIsUnloadfrm
    End Function

    Public Function GetSelectedIPAdd() As String
        GetSelectedIPAdd = strSelectedIPAdd
    End Function

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Only Cancel sets this flag, so closing through OK leaves it False.
        bIsUnloadfrm = True
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        strSelectedIPAdd = CStr(lstIPAdds.SelectedItem)
        Me.Close()
    End Sub

    Private Sub frmEditSettings_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call SetFontChartset(Me)

        ' Reset on every load so a reshown instance does not keep an earlier Cancel.
        bIsUnloadfrm = False

        If Not mvarResObj Is Nothing Then
            Call mvarResObj.RefreshForm(Me)

            If gbIsVOIP Then
                Me.Text = mvarResObj.GetString("#01036#VoIP board selection")
            Else
                Me.Text = mvarResObj.GetString("#01047#PBX selection")
            End If
        End If
    End Sub
End Class
