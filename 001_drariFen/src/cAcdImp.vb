Option Strict Off
Option Explicit On
''' <summary>
''' Codes the wizard compares with the user properties of Central Services.
''' </summary>
Public Class cAcdImp

    ''' <summary>The user topology: how the client reaches the PBX.</summary>
    Public Enum MediaServerType
        CSTA_via_LAN_with_Gateway = 0
        ChipPC = 1
    End Enum

    ''' <summary>The four profiles, in the order of the profile options and of ProductProfil.</summary>
    Public Enum ProfileType
        Reception = 0
        User = 1
        Supervision = 2
        Administrative = 3
    End Enum

    ''' <summary>The kind of set the user works on: a physical set, or the PC-based (SIP) set.</summary>
    Public Enum PIMphonyType
        ximpact = 0
        SIP_PIMphony = 1
    End Enum
End Class
