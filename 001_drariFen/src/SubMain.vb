Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Environment
Imports System.IO
Imports Microsoft.Win32
Imports Scripting

Module SubMain
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Sub OutputDebugString Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function OpenIcon Lib "user32" (ByVal hwnd As Long) As Long
    Declare Function OpenProcessToken Lib "advapi32.dll" _
                             (ByVal ProcessHandle As IntPtr,
                              ByVal DesiredAccess As Integer,
                              ByVal TokenHandle As IntPtr
                              ) As Long
    Private Declare Auto Function CloseHandle Lib "kernel32" (ByVal ProcessHandle As IntPtr) As Integer

    Private Const MODULE_NAME As String = "SubMain."
    Private Const FILE_NAME1 = "confdirect.ini"
    Private Const FILE_NAME2 = "confTapi21.ini"
    ' the windows sections from where to retrieve data
    Private Const SESSION_ADDRESS As String = "ADDRESS"
    Private Const SESSION_PIMPHONY As String = "PIMPHONY"
    ' the entries sections from where to retrieve data
    Private Const ENTRY_HOSTNAME = "Hostname"
    Private Const ENTRY_VOIP = "voipname"
    Private Const ENTRY_CENTRAL = "centralname"
    Private Const ENTRY_AREACODE = "AreaCode"
    Private Const ENTRY_COUNTRY = "Country"
    Private Const ENTRY_PREFIXE = "Prefixe"
    Private Const ENTRY_PROFILE = "Profil"
    Private Const ENTRY_EDN = "Edn"


    Public bAdminMode As Boolean
    Public gbDevelopper As Boolean
    Public gbIsVOIP As Boolean
    Public mvarResObj As Localizer
    Public Const TOKEN_QUERY = 8

    Public gsAocCSSessionId As String 'This value has been set by AOC-Client if this application is launched by AOC-Client

    Public gbRunInteractive As Boolean = True 'Disables the Auto-Config/silent mode
    Public gsAocCSSessionUser As String 'This value has been set by AOC-Client
    Public oCentralServices As cCentralServices
    Public mvarPhoneResObj As Localizer

    '=========================================================
    'LDAP
    Private Const SESSION_LDAP = "LDAP"
    Private Const ENTRY_HOST = "host"
    Private Const ENTRY_BASE = "base"
    Private Const ENTRY_PORT = "port"
    Private Const ENTRY_LOGIN = "login"
    Private Const ENTRY_PASSWORD = "password"
    Private Const ENTRY_SHOW_PATH = "show_path"
    Private Const ENTRY_SHOW_APPLICATION = "show_application"

    Private Const PREVIOUS_INSTANCE_MUTEXBASE As String = "MyaocWizardMutex" 'Hold back for previous instance of MSystem

    '######################################################################

    '' FUNCTION    : Main
    ''
    ''
    ''
    '' PARAMETERS  :
    ''
    ''
    '' DESCRIPTION : Entry point subroutine for the whole wizard
    ''

    Public Sub Main()
        Dim sTemp As String 'must be auto-trimmed if passed to non-string functions
        Dim sCmdLine As String
        Dim sFile As String
        Dim iHdl As Short
        Dim lProcessId As Integer
        Dim lBuffer As Integer
        Dim lLength As Integer
        Dim strBuffer As String = New String(" "c, 50)
        Dim cWizReg As CRegSettings
        Dim sProvName As String
        Dim iCurrentProgId As Integer
        Dim bFirstTime As Boolean
        Dim sEDN As String
        Dim iRetVal As Integer ' only to get back results
        Dim sEntryName As String  ' the entry of the ini file being read
        Dim sPortNum As String 'phone number of select station
        Dim bIsKeyExist As Boolean
        Dim result As Boolean
        Dim bIsProfileReadFromIni As Boolean 'if profile was read from confdirect.ini
        Dim hMutex As Threading.Mutex 'Hold back for previous instance of MSystem
        Dim bCreatedNew As Boolean
        Dim bAlreadyRunning As Boolean
        '#------------------------------------------------------------------------------------------------

        ' Don't start a new instance of MSystem while other one is running
        ' unless user request to override with "-FORCE" command line flag
        sTemp = Command()
        ' The whole command line must equal "-force" exactly, and the comparison is
        ' case-sensitive. This path skips the mutex, the argument parsing and the INI import, and
        ' goes straight to the form.
        If sTemp = "-force" Then
            Application.Run(frmWizard.DefInstance)
        Else
            ' The mutex name includes the user name, so only another instance for the same user
            ' blocks this one. bCreatedNew is False when that instance already holds the mutex,
            ' and Main then ends without showing anything.
            hMutex = New Threading.Mutex(True, PREVIOUS_INSTANCE_MUTEXBASE & System.Environment.UserName, bCreatedNew)
            If bCreatedNew Then
                bAlreadyRunning = False
            Else
                bAlreadyRunning = True
            End If
            If Not bAlreadyRunning Then
                Try
                    ' This runs before any HKEY_CURRENT_USER setting below is read.
                    modMultiUser.CopyHKLM2HKCU()
                    ' These defaults are set before the arguments are parsed, so "-a" and "-s" can
                    ' override them.
                    gsAocCSSessionId = Nothing
                    gbRunInteractive = True
                    bAdminMode = False

                    cWizReg = New CRegSettings
                    ' Passing Nothing makes GetCommandLine use its default of 5, so at most 5
                    ' tokens are examined.
                    Dim m_SubArgs() As String = GetCommandLine(Nothing).Clone
                    ' Element 0 holds the token count. With no arguments it is 0 and element 1
                    ' holds "nothing", so the loop does not run.
                    Dim iCmdCount As Short = CShort(m_SubArgs(0))
                    If iCmdCount > 0 Then
                        Dim i As Short
                        For i = 1 To iCmdCount
                            ' Tokens shorter than two characters would fail Substring(0, 2), so
                            ' they are skipped. Matching is on the prefix only, so "-admin" is
                            ' treated as "-a".
                            If m_SubArgs(i).Length > 1 Then
                                sTemp = m_SubArgs(i).Substring(0, 2)
                                Select Case sTemp
                                    Case "-a"
                                        ' Running in ADMIN mode so Wizard phone IP addresses & Service name
                                        ' available for EDIT and not just view-only.
                                        ' Launched from MSystem with command line parameters, but may also
                                        ' be launched directly from Start-Run Menu box
                                        bAdminMode = True
                                    Case "-c"
                                        ' The two tokens after "-c" are taken as the switch name and the provider IP
                                        ' address, and a blank or missing token leaves its value unchanged.
                                        If cWizReg.IsUserAdmin(HKEY_LOCAL_MACHINE, "TSpi_CSTA", "") = True Then
                                            If iCmdCount >= i + 1 AndAlso Len(Trim(m_SubArgs(i + 1))) > 0 Then
                                                SetRegValue(HKEY_LOCAL_MACHINE, "Software\Lormevan\TSpi_CSTA", "SwitchName", m_SubArgs(i + 1))
                                            End If

                                            If iCmdCount >= i + 2 AndAlso Len(Trim(m_SubArgs(i + 2))) > 0 Then
                                                SetRegValue(HKEY_LOCAL_MACHINE, "Software\Lormevan\TSpi_CSTA\Provider", "IpAddress", m_SubArgs(i + 2))
                                            End If
                                        End If

                                        cWizReg = Nothing
                                        i = i + 2
                                        End

                                    Case "-s"
                                        ' Parameter should be: "-s:<AocCSSessionId>"
                                        If m_SubArgs(i).Length > 3 Then
                                            Dim vArgs() As String
                                            Dim sDelimiters(0) As Char
                                            sDelimiters(0) = CChar(":")

                                            vArgs = m_SubArgs(i).Split(sDelimiters, 2)
                                            If vArgs.Length = 2 Then
                                                gsAocCSSessionId = vArgs(1)
                                            End If
                                        End If

                                    Case "-u"
                                        If m_SubArgs(i).Length > 3 Then
                                            Dim vArgs() As String
                                            Dim sDelimiters(0) As Char
                                            sDelimiters(0) = CChar(":")
                                            vArgs = m_SubArgs(i).Split(sDelimiters, 2)
                                            If vArgs.Length = 2 Then
                                                gsAocCSSessionUser = vArgs(1)
                                            End If
                                        End If
                                    Case Else
                                End Select
                            End If
                        Next i
                    End If
                    cWizReg.AppName = "4902"
                    cWizReg.hKey = CRegSettings.CST_HKEY.HKEY_CURRENT_USER
                    ' SetPimConf4-1 is "0" when this user has never passed this step.
                    iCurrentProgId = CInt(cWizReg.GetSetting_Renamed("Install", "SetPimConf4-1", "0"))
                    If iCurrentProgId = 0 Then
                        ' The restore tool runs only when an earlier configuration exists for this
                        ' user, and Main waits for it to finish.
                        bIsKeyExist = IsKeyExist(HKEY_CURRENT_USER, "Software\Lormevan\4902\Install", "IsWizConfigured")
                        If bIsKeyExist Then
                            sCmdLine = AppPath() & "\restpimconf4_0.exe"
                            If File.Exists(sCmdLine) Then
                                sCmdLine = sCmdLine & " -s"
                                lProcessId = Shell(sCmdLine, AppWinStyle.NormalFocus)
                                WaitOnProgram(lProcessId, False)
                            End If
                        End If

                        ' The marker is written even when the key or the restore tool is missing,
                        ' so this step runs at most once per user.
                        cWizReg.SaveSetting_Renamed("Install", "SetPimConf4-1", "-1")
                    End If

                    CustomizationRead()

                    '---Is the Wizard configured
                    result = (Val(Trim(cWizReg.GetSettingFromHKey(HKEY_CURRENT_USER, "4902", "Install", "IsWizConfigured", False))) <> 0)
                    If Not result Then
                        ' -----------------------------------------------------------------------------------------------------------
                        ' USER CONF IS NOT SET, BUT ARE WE LOADED FROM A FILE..
                        ' MANAGE HERE READ BACK OF THE FILE (IF EXISTENT)
                        ' freshly installed on this user; but perhaps we have something left on the PIM's file..
                        sFile = AppPath() & "\" & FILE_NAME1
                        ' confdirect.ini takes precedence. confTapi21.ini is used only when the
                        ' first file is absent.
                        If Dir(sFile, FileAttribute.Normal) = vbNullString Then
                            sFile = AppPath() & "\" & FILE_NAME2
                        End If
                        ' The flag is reset before the check, so it stays False when neither file
                        ' exists.
                        frmWizard.DefInstance.mvarbFileIniExist = False

                        If Dir(sFile, FileAttribute.Normal) <> vbNullString Then
                            '---Here the file is printable
                            frmWizard.DefInstance.mvarPIMserverAdd = ""
                            frmWizard.DefInstance.mvarbIsPhoneSet = True
                            '
                            frmWizard.DefInstance.mvarbFileIniExist = True

                            ''''''LDAP

                            ' Read the Ldap.Host name
                            sProvName = SESSION_LDAP
                            sEntryName = ENTRY_HOST
                            sCmdLine = ""

                            ' The default is an empty string, so a missing key returns 0 and the
                            ' field is left as it was. The buffer holds 50 characters including
                            ' the terminating null, so longer values are cut to 49.
                            lLength = GetPrivateProfileString(sProvName, sEntryName, sCmdLine, strBuffer, Len(strBuffer), sFile)

                            If lLength Then
                                ' Mid with lLength takes only the newly copied characters.
                                ' Leftovers from an earlier, longer value in the shared buffer are
                                ' ignored.
                                frmWizard.DefInstance.mvarLdapHost = Trim(Mid(strBuffer, 1, lLength))
                            Else
                                Err.Source = "drarifen"
                                LogError("SubMain.Main", Nothing, "The server Ldap field must be filled", "")

                            End If


                            ' Read the Ldap.Base name
                            sProvName = SESSION_LDAP
                            sEntryName = ENTRY_BASE
                            sCmdLine = ""

                            lLength = GetPrivateProfileString(sProvName, sEntryName, sCmdLine, strBuffer, Len(strBuffer), sFile)

                            If lLength Then
                                frmWizard.DefInstance.mvarLdapBase = Trim(Mid(strBuffer, 1, lLength))
                            Else
                                Err.Source = "drarifen"
                                LogError("SubMain.Main", Nothing, "The base Ldap field must be filled", "")

                            End If

                            ' Read the Ldap.Port name
                            sProvName = SESSION_LDAP
                            sEntryName = ENTRY_PORT
                            sCmdLine = ""

                            lLength = GetPrivateProfileString(sProvName, sEntryName, sCmdLine, strBuffer, Len(strBuffer), sFile)

                            If lLength Then
                                frmWizard.DefInstance.mvarLdapPort = Trim(Mid(strBuffer, 1, lLength))
                            Else
                                Err.Source = "drarifen"
                                LogError("SubMain.Main", Nothing, "The port Ldap field must be filled", "")

                            End If

                            ' Read the Ldap.Login name
                            sProvName = SESSION_LDAP
                            sEntryName = ENTRY_LOGIN
                            sCmdLine = ""

                            lLength = GetPrivateProfileString(sProvName, sEntryName, sCmdLine, strBuffer, Len(strBuffer), sFile)

                            If lLength Then
                                frmWizard.DefInstance.mvarLdapLogin = Trim(Mid(strBuffer, 1, lLength))
                            Else
                                Err.Source = "drarifen"
                                LogError("SubMain.Main", Nothing, "The login Ldap field must be filled", "")

                            End If

                            ' Read the Ldap.Password name
                            sProvName = SESSION_LDAP
                            sEntryName = ENTRY_PASSWORD
                            sCmdLine = ""

                            lLength = GetPrivateProfileString(sProvName, sEntryName, sCmdLine, strBuffer, Len(strBuffer), sFile)

                            If lLength Then
                                frmWizard.DefInstance.mvarLdapPassword = Trim(Mid(strBuffer, 1, lLength))
                            Else
                                Err.Source = "drarifen"
                                LogError("SubMain.Main", Nothing, "The password Ldap field must be filled", "")

                            End If

                            ' Read the Ldap.Show_path name
                            sProvName = SESSION_LDAP
                            sEntryName = ENTRY_SHOW_PATH
                            sCmdLine = ""

                            lLength = GetPrivateProfileString(sProvName, sEntryName, sCmdLine, strBuffer, Len(strBuffer), sFile)

                            If lLength Then
                                frmWizard.DefInstance.mvarLdapShowPath = Trim(Mid(strBuffer, 1, lLength))
                            Else
                                Err.Source = "drarifen"
                                LogError("SubMain.Main", Nothing, "The show path Ldap field must be filled", "")

                            End If

                            ' Read the Ldap.Show_Application name
                            sProvName = SESSION_LDAP
                            sEntryName = ENTRY_SHOW_APPLICATION
                            sCmdLine = ""

                            lLength = GetPrivateProfileString(sProvName, sEntryName, sCmdLine, strBuffer, Len(strBuffer), sFile)

                            If lLength Then
                                frmWizard.DefInstance.mvarLdapShowApplication = Trim(Mid(strBuffer, 1, lLength))
                            Else
                                Err.Source = "drarifen"
                                LogError("SubMain.Main", Nothing, "The show application Ldap field must be filled", "")

                            End If


                            ''''''

                            ' Read the Host name
                            sProvName = SESSION_ADDRESS
                            sEntryName = ENTRY_HOSTNAME
                            sCmdLine = ""

                            lLength = GetPrivateProfileString(sProvName, sEntryName, sCmdLine, strBuffer, Len(strBuffer), sFile)

                            If lLength Then
                                frmWizard.DefInstance.mvarCSTAIPAdd = Trim(Mid(strBuffer, 1, lLength))
                            Else
                                Err.Source = "drarifen"
                                LogError("SubMain.Main", Nothing, "The CSTA Ip Address field must be filled", "")

                            End If

                            ' This is set to True again here so that only the VoIP entry read
                            ' below can turn it off.
                            frmWizard.DefInstance.mvarbIsPhoneSet = True

                            ' Read the Edn name
                            sProvName = SESSION_PIMPHONY
                            sEntryName = ENTRY_EDN
                            sCmdLine = ""

                            lLength = GetPrivateProfileString(sProvName, sEntryName, sCmdLine, strBuffer, Len(strBuffer), sFile)

                            ' When an EDN is present, the phone number is also stored in the
                            ' registry as CSLogin right away.
                            If lLength Then
                                LogError("DEVTRACE step A.16.0", Nothing, "", "")
                                frmWizard.DefInstance.mvarPhoneSetNumber = Trim(Mid(strBuffer, 1, lLength))
                                Dim objCSProperty As New cCSProperty("Software\Lormevan\4902\AOCPhone\Settings", "CSLogin", True)
                                objCSProperty.RegValueData = frmWizard.DefInstance.mvarPhoneSetNumber
                                objCSProperty.SaveReg()

                                ' if the EDN is specified, we will not use the IP parameters (aocPhoneIpAdd).
                                frmWizard.DefInstance.mvarIP_EDN = ""
                            Else
                                frmWizard.DefInstance.mvarPhoneSetNumber = ""
                                frmWizard.DefInstance.mvarIP_EDN = ""
                            End If

                            ' Read the VOIP name
                            sProvName = SESSION_ADDRESS
                            sEntryName = ENTRY_VOIP
                            sCmdLine = ""
                            lLength = GetPrivateProfileString(sProvName, sEntryName, sCmdLine, strBuffer, Len(strBuffer), sFile)

                            ' This block must stay after the EDN read. A VoIP address clears the
                            ' phone number taken from the EDN, although CSLogin has already been
                            ' saved by then.
                            If lLength Then
                                ' The voip address is present: put IsPhoneSet = false
                                frmWizard.DefInstance.mvarIPLANAdd = Trim(Mid(strBuffer, 1, lLength))
                                frmWizard.DefInstance.mvarbIsPhoneSet = False
                                frmWizard.DefInstance.mvarPhoneSetNumber = ""
                            Else
                                Err.Source = "drarifen"
                                LogError("SubMain.Main", Nothing, "The VoIp Address field is empty", "")
                            End If


                            ' Read the Profile name
                            sProvName = SESSION_PIMPHONY
                            sEntryName = ENTRY_PROFILE
                            sCmdLine = ""

                            lLength = GetPrivateProfileString(sProvName, sEntryName, sCmdLine, strBuffer, Len(strBuffer), sFile)

                            If lLength Then
                                ' The Profile is present: put iscatread = 1
                                frmWizard.DefInstance.mvarbIsProfileReadFromIni = True
                                frmWizard.DefInstance.mvarProfile = Trim(Mid(strBuffer, 1, lLength))
                                ' The comparison ignores case. Each profile name is replaced by
                                ' its numeric code from 0 to 3, and values that are already
                                ' numeric pass through unchanged.
                                Select Case UCase$(frmWizard.DefInstance.mvarProfile)
                                    Case "BASIC"
                                        frmWizard.DefInstance.mvarProfile = Trim(Str(0))
                                    Case "PRO"
                                        frmWizard.DefInstance.mvarProfile = Trim(Str(1))
                                    Case "TEAM"
                                        frmWizard.DefInstance.mvarProfile = Trim(Str(2))
                                    Case "OPERATOR"
                                        frmWizard.DefInstance.mvarProfile = Trim(Str(3))
                                End Select
                                ' A numeric profile outside 0..3, such as 7 or -1, falls back to
                                ' 2.
                                If Val(frmWizard.DefInstance.mvarProfile) < 0 Or Val(frmWizard.DefInstance.mvarProfile) > 3 Then
                                    frmWizard.DefInstance.mvarProfile = Trim(Str(2))
                                End If
                            Else
                                ' With no profile entry, the default code is 2 (TEAM).
                                frmWizard.DefInstance.mvarProfile = Trim(Str(2))
                                Err.Source = "drarifen"
                                LogError("SubMain.Main", Nothing, "The Profile field is empty", "")
                            End If

                            ' Silent mode needs both the CSTA address and the phone number. A VoIP
                            ' entry clears the phone number, so a VoIP setup always stays
                            ' interactive.
                            If ((Len(frmWizard.DefInstance.mvarCSTAIPAdd) <> 0) And (Len(frmWizard.DefInstance.mvarPhoneSetNumber) <> 0)) Then gbRunInteractive = False
                        Else
                            ' With no INI file, the form is shown so the user can enter the
                            ' settings by hand.
                            frmWizard.DefInstance.Visible = True
                        End If
                    End If
                Catch ex As Exception
                    Trace.WriteLine("Main failed: " & ex.Message)
                    'Some exception happened.. continue and show the menu and listen for events from CentralServices
                    Application.Run(frmWizard.DefInstance)
                    GC.KeepAlive(hMutex)
                    Return
                End Try

                ' The form starts hidden when a session ID came from "-s" or when the INI import
                ' enabled silent mode.
                If Not (gsAocCSSessionId Is Nothing) Or gbRunInteractive = False Then
                    frmWizard.DefInstance.Visible = False
                End If
                Application.Run(frmWizard.DefInstance)
                ' The mutex is held until the wizard ends.
                GC.KeepAlive(hMutex)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Provides a tokenized string array of the of the current command line.
    ''' The first (index=0) element is the count of the tokens
    ''' </summary>
    ''' <param name="MaxArgs">Optional parameter sets arrary upper bound</param>
    ''' <returns> string array.</returns>
    '''<remarks> The default for MaxArgs is 5. The lower bound is always 1 </remarks>
    ''' 

    Private Function GetCommandLine(Optional ByRef MaxArgs As Object = Nothing) As String()
        ' MaxArgs is ByRef, so a caller's Nothing is replaced by 5. The array is sized 0..MaxArgs,
        ' with slot 0 reserved for the count.
        If IsNothing(MaxArgs) Then MaxArgs = 5
        Dim myArray(CInt(MaxArgs)) As String
        Dim AChar, sCmdLine As String
        Dim ArgLen As Integer
        Dim NumArgs As Integer = 0
        Dim InArg As Boolean = False
        Dim I As Integer
        Dim myReturn() As String

        ' Only spaces and tabs separate tokens. Quotes are not honoured, so a quoted path
        ' containing spaces becomes several tokens.
        sCmdLine = Command()
        ArgLen = Len(sCmdLine)
        'Search through characters in CommandLine
        For I = 1 To ArgLen
            'select current character
            AChar = Mid(sCmdLine, I, 1)
            'test for space or tab
            If (AChar <> " ") And (AChar <> vbTab) Then
                'neither space nor tab
                If InArg = False Then
                    'if this is a new argument, increment the argcount
                    If NumArgs = MaxArgs Then Exit For
                    ' Once MaxArgs tokens have been collected, the loop stops, and any further
                    ' text is dropped.
                    NumArgs = NumArgs + 1
                    'set InArg True to prevent incrementing argcnt until end of argument
                    InArg = True
                End If
                'concatenate the current character to the output argument
                myArray(NumArgs) = myArray(NumArgs) & AChar
            Else
                'found a space or a tab, set InArg False to signal end of current arg
                InArg = False
            End If
            'At top of For loop, check for max args reached
        Next I

        'return an appopriately ReDim'd array
        'If int(MaxArgs) > NumArgs, we need to resize it
        If NumArgs > 0 Then
            ' The array is shrunk so that its upper bound equals the token count, e.g. "-a -s:x"
            ' gives {"2", "-a", "-s:x"}.
            ReDim Preserve myArray(NumArgs)
        Else
            ' With no tokens, the array keeps its full size and element 1 is set to "nothing".
            ' Callers have to check element 0 rather than the length.
            myArray(1) = "nothing"
        End If
        'Zero element of array is number of args
        myArray(0) = CStr(NumArgs)
        myReturn = myArray.Clone
        GetCommandLine = myReturn
        'End GetCommandLine
    End Function
    Public Sub TestCentralServices()
    End Sub
    ''' <summary>
    ''' This inserts the machine name directly after the first underscore in audioFile.txt, for
    ''' example "abc_def" with machine "PC1" becomes "abc_PC1def". Any error is only traced.
    ''' </summary>
    Public Sub fillAudioFile()
        Dim audioFile As String = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "audioFile.txt")
        Dim shortcutFile As TextStream
        Dim f As FileSystemObject

        Try
            Dim pcName As String = System.Environment.MachineName
            If pcName.Length > 0 Then
                f = CType(CreateObject("Scripting.FileSystemObject"), FileSystemObject)
                ' The third argument creates the file if it is missing. An empty file has no
                ' underscore, so IndexOf returns -1 and the name is written at position 0.
                shortcutFile = f.OpenTextFile(audioFile, IOMode.ForReading, True, Tristate.TristateFalse)

                Dim fileContent As String = ""
                If Not shortcutFile.AtEndOfStream Then fileContent = shortcutFile.ReadAll

                Dim i As Integer
                shortcutFile.Close()

                i = fileContent.IndexOf(pcName)
                ' This is a case-sensitive substring search, so the name counts as present if it
                ' appears anywhere in the file, even inside other text.
                If fileContent.IndexOf(pcName) = -1 Then
                    Dim index As Integer = fileContent.IndexOf("_")
                    shortcutFile = f.OpenTextFile(audioFile, IOMode.ForWriting, True, Tristate.TristateFalse)
                    shortcutFile.Write(fileContent.Substring(0, index + 1) + pcName + fileContent.Substring(index + 1))
                    shortcutFile.Close()
                    Trace.WriteLine("audioFile configured for " & pcName)
                Else
                    Trace.WriteLine("audioFile already configured for " & pcName)
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine("fileAudioFile failed: " & ex.Message)
        End Try
    End Sub
End Module
