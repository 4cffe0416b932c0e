' Wraps one of two resource localizers, chosen at construction, and forwards icon, image, string
' and mode calls to it. The field is typed Object and Option Strict is off, so these calls are
' bound late. RefreshForm walks a control tree and replaces each caption that begins with "#" with
' the string the chosen localizer returns for it.
Option Strict Off
Option Explicit On

Public Class Localizer
    Private MyLocalizer As Object
    Public Shared WIZINTRES As Integer = 1
    Public Shared PHONEINTRES As Integer = 2

    Public Sub New()
        MyLocalizer = New WizInt.Localizer

    End Sub
    ''' <summary>
    ''' Only PHONEINTRES selects the phone resources. WIZINTRES or any other value gets the same
    ''' localizer as the parameterless constructor.
    ''' </summary>
    Public Sub New(ByVal resInt As Integer)
        If (resInt = PHONEINTRES) Then
            MyLocalizer = New PhoneRes.Localizer
        Else
            MyLocalizer = New WizInt.Localizer
        End If
    End Sub
    Public ReadOnly Property DebugID() As Object
        Get
            DebugID = MyLocalizer.DebugID
        End Get
    End Property

    Public Function GetIcon(ByRef intRef As Short) As stdole.StdPicture
        Return MyLocalizer.GetIcon(intRef)
    End Function

    Public Function GetImage(ByRef intRef As Short) As stdole.StdPicture
        Return MyLocalizer.GetImage(intRef)
    End Function
    Public Function GetString(ByRef sRef As String) As String
        Return MyLocalizer.GetString(sRef)
    End Function

    Public Overridable Property Mode() As WizInt.LocMode
        Get
            Mode = MyLocalizer.Mode
        End Get
        Set(ByVal Value As WizInt.LocMode)
            MyLocalizer.Mode = Value
        End Set
    End Property

    'Sets a form or windows control's text to that specified in the resource table.
    Public Sub RefreshForm(ByRef frm As Object)
        Dim lframecontrol As System.Windows.Forms.Control

        On Error Resume Next
        For Each lframecontrol In frm.Controls
            If (lframecontrol.Text.StartsWith("#")) Then
                lframecontrol.Text = MyLocalizer.GetString(lframecontrol.Text)
            End If

            ' Recursing on every control reaches controls nested inside containers. On Error
            ' Resume Next means a control that raises an error is skipped and the walk goes on.
            RefreshForm(lframecontrol)
        Next
    End Sub
End Class
