' Holds the global feature switches and the profile and licence helpers. GetProductProfil reads
' the product profile number from the "4902" registry settings. It prefers HKEY_CURRENT_USER and
' falls back to HKEY_LOCAL_MACHINE when the user copy is missing or out of range. SetProfil then
' turns that number into the gbFeature flags that other code reads. IsLicenseOK and
' SaveLicenseValue share the Install\IsShowWindows value through CRegSettings, and LTrace sends
' developer trace text to the debugger output.
Option Strict Off
Option Explicit On
Module mgeneric

	''' <summary>
	''' Set together by SetProfil; they keep their earlier values when SetProfil gets a number it
	''' does not handle.
	''' </summary>
	Public gbFeatureBLF_Enable As Boolean
	Public gbFeaturePopup_Enable As Boolean
	Public gbFeatureAssistantMode_Enable As Boolean
	Public gbFeatureVMB_Enable As Boolean
	Public gbFeatureCentralizedLog_Enable As Boolean
	Public gProfil As Integer
	Public gTryAnBuy As Boolean
	Public Const BasicProfilKey As String = "Basic"
	Public Const ProProfilKey As String = "Pro"
	Public Const TeamProfilKey As String = "Team"
	Public Const PROFILKEY As String = "4902\Profil"
	Public Const SUCCESS As Short = 0
	Public Const TAPICNX_ERR_DEVSPEC_FAILED As Short = -2
	Public Const FAIL As Short = 32
	Public Const WAITERR_WAITABORTED As Short = 33
	Public Const NOLICENSEAVAILABLE As Short = 34
	Public Const Basic As Short = 0
	Public Const Pro As Short = 1
	Public Const Team As Short = 2
	Public Const [Operator] As Short = 3
	Public Const PIMPRO As Short = 0
	Public Const PIMTEAM As Short = 1
	Public Const LICENSE_TYPE_CTI_NORMAL As Short = 0
	Public Const LICENSE_TYPE_CTI_TEMP As Short = 1
	Public Const LICENSE_ID_NIL As Integer = 65535
	Public Const LICENSE_FAIL As Short = 2000

    Public Sub SetProfil(ByRef Profil As Integer)
        Dim S As String

        If gbDevelopper Then
            S = "In SetProfil"
            LTrace(S)
        End If
        ' Basic enables only centralized logging, Pro adds popup and VMB, and Team enables all
        ' five flags. Operator (3) and any other value match no case and change nothing.
        Select Case Profil
            Case Basic
                If gbDevelopper Then
                    S = "Set Basic Profil"
                    LTrace(S)
                End If

                gbFeatureBLF_Enable = False
                gbFeaturePopup_Enable = False
                gbFeatureAssistantMode_Enable = False
                gbFeatureVMB_Enable = False
                gbFeatureCentralizedLog_Enable = True
            Case Pro
                If gbDevelopper Then
                    S = "Set Pro Profil"
                    LTrace(S)
                End If

                gbFeatureBLF_Enable = False
                gbFeaturePopup_Enable = True
                gbFeatureAssistantMode_Enable = False
                gbFeatureVMB_Enable = True
                gbFeatureCentralizedLog_Enable = True

            Case Team
                If gbDevelopper Then
                    S = "Set Team Profil"
                    LTrace(S)
                End If

                gbFeatureBLF_Enable = True
                gbFeaturePopup_Enable = True
                gbFeatureAssistantMode_Enable = True
                gbFeatureVMB_Enable = True
                gbFeatureCentralizedLog_Enable = True

        End Select

        If gbDevelopper Then
            S = "Exit SetProfil"
            LTrace(S)
        End If
    End Sub

    Public Sub LTrace(ByRef Msg As String)


        Dim S As String

        ' A CR LF is appended so that each trace appears as its own line in the debugger output.
        S = Msg & vbCrLf
        SubMain.OutputDebugString(S)


    End Sub

    Public Function GetProductProfil() As Integer

        Dim RegistrySettings As New CRegSettings
        Dim strProfil As String

        RegistrySettings.hKey = CRegSettings.CST_HKEY.HKEY_CURRENT_USER
        RegistrySettings.AppName = "4902"

        ' The default "-1" is returned when the value is absent, and it fails the range check
        ' below.
        strProfil = RegistrySettings.GetSetting_Renamed("Install", "ProductProfil", CStr(-1))

        ' Or evaluates every operand, which does no harm here because Val returns 0 for
        ' non-numeric text. Example: a missing user value gives "-1", so the machine value, say
        ' "1", is read, copied to the user key and returned as 1.
        If Not IsNumeric(strProfil) Or Val(strProfil) < 0 Or Val(strProfil) > 3 Then
            RegistrySettings.hKey = CRegSettings.CST_HKEY.HKEY_LOCAL_MACHINE
            strProfil = RegistrySettings.GetSetting_Renamed("Install", "ProductProfil", CStr(-1))
            RegistrySettings.hKey = CRegSettings.CST_HKEY.HKEY_CURRENT_USER
            ' The machine value is written to the user key whatever it holds, so a valid one is
            ' found in the user key on the next call.
            RegistrySettings.SaveSetting_Renamed("Install", "ProductProfil", strProfil)
        End If
        RegistrySettings = Nothing

        ' CInt raises a conversion error if neither registry copy holds a number.
        GetProductProfil = CInt(strProfil)

    End Function

    Public Function IsLicenseOK() As Boolean
        Dim RegistrySettings As New CRegSettings
        Dim boLicense As Boolean
        RegistrySettings.hKey = CRegSettings.CST_HKEY.HKEY_CURRENT_USER
        RegistrySettings.AppName = "4902"
        ' The string is converted to Boolean implicitly: "0" gives False, any other number gives
        ' True, and text that is neither a number nor True/False raises a conversion error.
        boLicense = RegistrySettings.GetSetting_Renamed("Install", "IsShowWindows", CStr(0))
        RegistrySettings = Nothing
        Return boLicense
    End Function

    Public Sub SaveLicenseValue(ByRef iValue As Short)

        Dim rgs As New CRegSettings
        rgs.hKey = CRegSettings.CST_HKEY.HKEY_CURRENT_USER
        rgs.AppName = "4902"
        ' Stored as text so that IsLicenseOK reads it back: 0 means False and any other value
        ' means True.
        rgs.SaveSetting_Renamed("Install", "IsShowWindows", CStr(iValue))
        rgs = Nothing
    End Sub

End Module
