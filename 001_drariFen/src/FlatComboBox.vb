Option Strict Off
Option Explicit On
''' <summary>
''' A combo box with a flat look, as the wizard shows its LAN/WAN choice.
''' </summary>
Public Class FlatComboBox
    Inherits System.Windows.Forms.ComboBox

    Public Sub New()
        MyBase.New()
        FlatStyle = System.Windows.Forms.FlatStyle.Flat
    End Sub
End Class
