' Stand-in for the Windows telephony libraries tapi3lib (TAPI 3) and ACTTLLib (TAPI 2): the
' current telephony location is read from the registry key that Windows keeps it in, and the
' dialing dialog / provider configuration make sure a current location exists.
Namespace tapi3lib
    Public Interface ITLocationInfo
        ReadOnly Property CityCode As String
        ReadOnly Property CountryCode As Integer
        ReadOnly Property LocalAccessCode As String
        ReadOnly Property LongDistanceAccessCode As String
    End Interface

    Public Interface ITAddressTranslation
        ReadOnly Property Locations(ByVal index As Integer) As Object
        Sub TranslateDialog(ByVal hwndOwner As Integer, ByVal pAddressIn As String)
    End Interface

    Public Class TAPI
        ''' <summary>
        ''' This does nothing here, whereas the real TAPI.Initialize starts the TAPI session that
        ''' the other calls depend on.
        ''' </summary>
        Public Sub Initialize()
        End Sub

        Public Sub Shutdown()
        End Sub

        Public ReadOnly Property Addresses(ByVal index As Integer) As Object
            Get
                Return New Address
            End Get
        End Property
    End Class

    Friend Class Address
        Implements ITAddressTranslation

        ''' <summary>
        ''' The index is ignored and the current location always comes back, whereas the real
        ''' property lists every dialing location.
        ''' </summary>
        Public ReadOnly Property Locations(ByVal index As Integer) As Object Implements ITAddressTranslation.Locations
            Get
                Return TelephonyLocation.Current()
            End Get
        End Property

        ''' <summary>
        ''' No dialog is shown here. It only stores a default location when none is current, whereas
        ''' the real TranslateDialog opens the dialing properties dialog.
        ''' </summary>
        Public Sub TranslateDialog(ByVal hwndOwner As Integer, ByVal pAddressIn As String) Implements ITAddressTranslation.TranslateDialog
            TelephonyLocation.Ensure()
        End Sub
    End Class

    ''' <summary>The current location of HKLM\Software\Microsoft\Windows\CurrentVersion\Telephony\Locations.</summary>
    Public Class TelephonyLocation
        Implements ITLocationInfo

        Public Const LOCATIONS_KEY As String = "Software\Microsoft\Windows\CurrentVersion\Telephony\Locations"
        Private ReadOnly mKey As RegistryKey

        Private Sub New(ByVal key As RegistryKey)
            mKey = key
        End Sub

        Private Shared Function CurrentId() As Integer
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(LOCATIONS_KEY)
                If key Is Nothing Then Return 0
                Return CInt(Val(CStr(key.GetValue("CurrentID", 0))))
            End Using
        End Function

        ''' <summary>The current location; its values are empty when there is none.</summary>
        Public Shared Function Current() As TelephonyLocation
            Return New TelephonyLocation(Registry.LocalMachine.OpenSubKey(LOCATIONS_KEY & "\Location" & CurrentId()))
        End Function

        ''' <summary>Makes a location with the default dialing values current when none is.</summary>
        Public Shared Sub Ensure()
            If CurrentId() > 0 Then Return
            Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(LOCATIONS_KEY & "\Location1")
                key.SetValue("Name", "My Location")
                key.SetValue("AreaCode", "0")
                key.SetValue("Country", 33, RegistryValueKind.DWord)
                key.SetValue("OutsideAccess", "0")
                key.SetValue("LongDistanceAccess", "0")
            End Using
            Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(LOCATIONS_KEY)
                key.SetValue("CurrentID", 1, RegistryValueKind.DWord)
            End Using
        End Sub

        Private Function Value(ByVal name As String) As String
            If mKey Is Nothing Then Return ""
            Return CStr(mKey.GetValue(name, ""))
        End Function

        Public ReadOnly Property CityCode As String Implements ITLocationInfo.CityCode
            Get
                Return Value("AreaCode")
            End Get
        End Property

        Public ReadOnly Property CountryCode As Integer Implements ITLocationInfo.CountryCode
            Get
                Return CInt(Val(Value("Country")))
            End Get
        End Property

        Public ReadOnly Property LocalAccessCode As String Implements ITLocationInfo.LocalAccessCode
            Get
                Return Value("OutsideAccess")
            End Get
        End Property

        Public ReadOnly Property LongDistanceAccessCode As String Implements ITLocationInfo.LongDistanceAccessCode
            Get
                Return Value("LongDistanceAccess")
            End Get
        End Property
    End Class
End Namespace

Namespace ACTTLLib
    Public Class ACT
        Public Sub Initialize()
        End Sub

        Public Sub ProviderConfig(ByVal hwnd As Integer)
            tapi3lib.TelephonyLocation.Ensure()
        End Sub
    End Class

    Public Class ExtensionItem
        Private ReadOnly mLocation As tapi3lib.TelephonyLocation = tapi3lib.TelephonyLocation.Current()

        Public ReadOnly Property TelephonyAreaCode As String
            Get
                Return mLocation.CityCode
            End Get
        End Property

        Public ReadOnly Property TelephonyCountryCode As Integer
            Get
                Return mLocation.CountryCode
            End Get
        End Property

        Public ReadOnly Property TelephonyOutsideAccess As String
            Get
                Return mLocation.LocalAccessCode
            End Get
        End Property

        Public ReadOnly Property TelephonylongDistanceAccess As String
            Get
                Return mLocation.LongDistanceAccessCode
            End Get
        End Property
    End Class
End Namespace
