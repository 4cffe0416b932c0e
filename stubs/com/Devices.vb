' Stand-ins for two device libraries: audibitlib (the external handset of an audio card), as on a
' machine with no handset installed, and detecsrvlib (network discovery of the PBX main boards),
' which reports the addresses listed, comma-separated, in the environment variable
' DETECSRV_ADDRESSES, and none when it is unset.
Namespace audibitlib
    Public Class HandSet
        Public ReadOnly Property NbPortDevice As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property Installed(ByVal index As Integer) As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property NamePortDevice(ByVal index As Integer) As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property USBDeviceType As String
            Get
                Return ""
            End Get
        End Property
    End Class
End Namespace

Namespace detecsrvlib
    Public Class FindSrv
        Private mFound As String() = New String() {}
        Private mNext As Integer

        Public Function Initialize() As Integer
            Return 0
        End Function

        Public Function DiscoverSrvAddress(ByVal timeoutSeconds As Integer) As Integer
            Dim list As String = Environment.GetEnvironmentVariable("DETECSRV_ADDRESSES")
            If list Is Nothing Then list = ""
            mFound = Array.FindAll(list.Split(","c), Function(s) s.Trim().Length > 0)
            mNext = 0
            Return 0
        End Function

        Public ReadOnly Property Discover_Count As Short
            Get
                Return CShort(mFound.Length)
            End Get
        End Property

        Public ReadOnly Property Discover_FirstSrvAddress As String
            Get
                mNext = 0
                Return Discover_NextSrvAddress
            End Get
        End Property

        Public ReadOnly Property Discover_NextSrvAddress As String
            Get
                If mNext >= mFound.Length Then Return ""
                mNext += 1
                Return mFound(mNext - 1).Trim()
            End Get
        End Property
    End Class
End Namespace
