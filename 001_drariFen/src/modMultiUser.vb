Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Principal
Imports System.Diagnostics


''' <summary>
''' Works out where the application keeps its data files, creates those folders, and detects whether
''' another copy of the program is already running. DataPath resolves the folder once from the
''' registry and the user profile and caches it; the file-name functions build on it. DataPath also
''' sets bPrivateFiles, which MakeDir and SetFileEveryoneAccess read to decide whether new folders
''' and files get an access list letting Everyone modify them, so DataPath has to run before either
''' of them for that choice to be right. IsAlreadyRunning uses a named mutex, held in ghMutex, with
''' ExistingInstance and ISTerminalServicesEnabled deciding the result code. It also has helpers to
''' register a COM server with regsvr32, wait for a process, map a language index to a folder name
''' and copy default settings from HKLM to HKCU.
''' </summary>
Module modMultiUser
	
	''' <summary>
	''' Prefix for the source names given to LogError, so entries read
	''' "modMultiUser.&lt;method&gt;".
	''' </summary>
	Private Const MODULE_NAME As String = "modMultiUser."
	
	'Used to get user id (Multiusers) - OpenProcessToken
	
	Public Const TOKEN_QUERY As Integer = 8
	
	''' <summary>
	''' Bare file names; each accessor below joins one of them to DataPath with a backslash.
	''' </summary>
	Public Const LOG_FILENAME As String = "log.mdb"
	Public Const PERSLIST_FILENAME As String = "list.mdb"
	Public Const SBC_FILENAME As String = "sbc.mdb"
	Public Const POPUP_FILENAME As String = "current.alf"
	
	Public Const DACL_SECURITY_INFORMATION As Short = 4
	Public Const SECURITY_DESCRIPTOR_REVISION As Short = 1
	''' <summary>
	''' Cached data folder; an empty string means DataPath has not resolved it yet.
	''' </summary>
	Dim sDataPath As String
	''' <summary>
	''' Caches for the file names, each filled on the first call of its accessor and never rebuilt.
	''' </summary>
	Dim sLogFileName As String
	Dim sPersListFIleName As String
	Dim sSbcFileName As String
	Dim sPopupFileName As String
	
	''' <summary>
	''' True when DataPath chose a per-user folder. MakeDir and SetFileEveryoneAccess then leave
	''' default security in place. It is False until DataPath has run.
	''' </summary>
	Dim bPrivateFiles As Boolean
	
	''' <summary>
	''' Subfolder that holds the popup file; PopupFileName also spells "\Wizards\" out, so both must
	''' change together.
	''' </summary>
	Private Const CfgPath As String = "\Wizards"
	''' <summary>
	''' Return codes of SHGetFolderPath tested by the two folder-path functions; any other code
	''' leaves their result empty without logging.
	''' </summary>
	Private Const S_OK As Short = &H0s
	Private Const S_FALSE As Short = &H1s
	Private Const E_INVALIDARG As Integer = &H80070057
	Private Const CSIDL_APPDATA As Integer = &H1A 'Application Data Path      (MAKEINTLIST(CSIDL_APPDATA,0))
	Private Const CSIDL_LOCAL_APPDATA As Integer = &H1C
	Private Const CSIDL_STARTUP As Integer = &H7 'Start Menu\Programs\Startup
	''' <summary>
	''' ORed into the folder id, this flag asks the shell to create the folder if it is missing.
	''' </summary>
	Private Const CSIDL_FLAG_CREATE As Integer = &H8000
	Private Const SHGFP_TYPE_CURRENT As Short = &H0s 'current value for user, verify it exists
	Private Const SHGFP_TYPE_DEFAULT As Short = &H1s 'default value, may not exist
	Private Const MAX_PATH As Short = 260
	
	Const gstrSEP_DIR As String = "\" 'The directory seperator character
	Const gstrCOLON As String = ":"
	
	''' <summary>
	''' The Short literal &amp;HFFFFs is -1, which widens to the Integer -1 that matches the API's
	''' INFINITE and WAIT_FAILED values.
	''' </summary>
	Private Const PROCESS_ALL_ACCESS As Integer = &H1F0FFF
	Private Const INFINITE As Short = &HFFFFs
	Private Const WAIT_FAILED As Short = &HFFFFs
	Private Const STILL_ACTIVE As Short = 259
	Private Const INVALID_HANDLE_VALUE As Short = -1
	''' <summary>
	''' Win32 error codes read right after CreateMutex in IsAlreadyRunning.
	''' </summary>
	Public Const ERROR_ALREADY_EXISTS As Short = 183
	Public Const ERROR_ACCESS_DENIED As Short = 5
	
	Public Const API_FALSE As Integer = 0
	
	''' <summary>
	''' Result codes of IsAlreadyRunning: 0 no other instance, 1 instance of this user found, 2
	''' mutex held by another user, 3 another instance under Terminal Services.
	''' </summary>
	Public Const LNG_PREV_INSTANCE_NOT_FOUND As Integer = 0
	Public Const LNG_PREV_INSTANCE_FOUND As Integer = 1
	Public Const LNG_MULTIUSER_PREV_INSTANCE_FOUND As Integer = 2
	Public Const LNG_MULTIUSER_TSE_PREV_INSTANCE_FOUND As Integer = 3
	
	
	Structure ACL
		Dim AclRevision As Byte
		Dim Sbz1 As Byte
		Dim AclSize As Short
		Dim AceCount As Short
		Dim Sbz2 As Short
	End Structure
	
	''' <summary>
	''' Passed to CreateDirectory and CreateMutex; nLength must hold the structure size, and a zero
	''' descriptor pointer means default security.
	''' </summary>
	Structure SECURITY_ATTRIBUTES
		Dim nLength As Integer
		Dim lpSecurityDescriptor As IntPtr
		Dim bInheritHandle As Integer
	End Structure
	
	''' <summary>
	''' Absolute-form descriptor: SetSecurityDescriptorDacl stores the address of the access list in
	''' Dacl, so that list must stay pinned for as long as the descriptor is used.
	''' </summary>
	Structure SECURITY_DESCRIPTOR
		Dim Revision As Byte
		Dim Sbz1 As Byte
		Dim Control As Short
		Dim Owner As IntPtr
		Dim Group As IntPtr
		Dim sACL As IntPtr
		Dim Dacl As IntPtr
	End Structure
	
	Private Structure FILETIME
		Dim dwLowDateTime As Integer
		Dim dwHighDateTime As Integer
	End Structure
	
	''' <summary>
	''' Filled by FindFirstFileA; the fixed-length strings give the 260- and 14-character ANSI
	''' fields of the native layout.
	''' </summary>
	Private Structure WIN32_FIND_DATA
		Dim dwFileAttributes As Integer
		Dim ftCreationTime As FILETIME
		Dim ftLastAccessTime As FILETIME
		Dim ftLastWriteTime As FILETIME
		Dim nFileSizeHigh As Integer
		Dim nFileSizeLow As Integer
		Dim dwReserved0 As Integer
		Dim dwReserved1 As Integer
		<VBFixedString(260), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Public cFileName As String
		<VBFixedString(14), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=14)> Public cAlternate As String
	End Structure
	
	Private Enum eExtendedNameFormat
		NameUnknown = 0
		NameFullyQualifiedDN = 1
		NameSamCompatible = 2
		NameDisplay = 3
		NameUniqueId = 6
		NameCanonical = 7
		NameUserPrincipal = 8
		NameCanonicalEx = 9
		NameServicePrincipal = 10
	End Enum
	
	Public Declare Function OpenProcessToken Lib "advapi32.dll"  (ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As Integer, ByRef TokenHandle As IntPtr) As Integer
	Private Declare Auto Function CloseHandle Lib "kernel32" (ByVal ProcessHandle As IntPtr) As Integer
	''' <summary>
	''' nSize is in/out: buffer length in characters going in, length written coming back.
	''' </summary>
	Public Declare Function GetUserNameApi Lib "advapi32.dll"  Alias "GetUserNameA"(ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
	Public Declare Function InitializeSecurityDescriptor Lib "advapi32.dll" (ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, ByVal dwRevision As Integer) As Integer
	''' <summary>
	''' Passing the first byte of the ACL array ByRef hands the API the address of the whole list.
	''' The "Null" alias takes an Integer instead, so a zero can be given as the list pointer.
	''' </summary>
	Public Declare Function SetSecurityDescriptorDacl Lib "advapi32.dll" (ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, ByVal bDaclPresent As Integer, ByRef pDacl As Byte, ByVal bDaclDefaulted As Integer) As Integer
	Public Declare Function SetSecurityDescriptorDaclNull Lib "advapi32.dll" Alias "SetSecurityDescriptorDacl" (ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR, ByVal bDaclPresent As Integer, ByVal pDacl As Integer, ByVal bDaclDefaulted As Integer) As Integer
	Public Declare Function SetFileSecurity Lib "advapi32.dll" Alias "SetFileSecurityA" (ByVal lpFileName As String, ByVal SecurityInformation As Integer, ByRef pSecurityDescriptor As SECURITY_DESCRIPTOR) As Integer
	Private Declare Function SHGetFolderPath Lib "shfolder" Alias "SHGetFolderPathA" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByVal hToken As Integer, ByVal dwFlags As Integer, ByVal pszPath As String) As Integer
	Private Declare Function WNetGetUser Lib "mpr.dll"  Alias "WNetGetUserA"(ByVal lpName As String, ByVal lpUserName As String, ByRef lpnLength As Integer) As Integer
	''' <summary>
	''' MakeDir calls the ByRef form when it built a descriptor and the "Null" form otherwise.
	''' </summary>
	Public Declare Function CreateDirectory Lib "kernel32"  Alias "CreateDirectoryA"(ByVal lpPathName As String, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES) As Integer
	Public Declare Function CreateDirectoryNull Lib "kernel32"  Alias "CreateDirectoryA"(ByVal lpPathName As String, ByVal lpSecurityAttributes As SECURITY_ATTRIBUTES) As Integer
	Private Declare Function GetSystemDirectory Lib "kernel32"  Alias "GetSystemDirectoryA"(ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
	
	Private Declare Function FindFirstFile Lib "kernel32"  Alias "FindFirstFileA"(ByVal lpFileName As String, ByRef lpFindFileData As WIN32_FIND_DATA) As Integer
	Private Declare Function FindClose Lib "kernel32" (ByVal hFindFile As Integer) As Integer
	Private Declare Sub CoFreeUnusedLibraries Lib "ole32" ()
	Private Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
	Private Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer
	Private Declare Function GetExitCodeProcess Lib "kernel32" (ByVal hProcess As Integer, ByRef lpExitCode As Integer) As Integer
	Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
	Public Declare Function CreateMutex Lib "kernel32"  Alias "CreateMutexA"(ByRef lpMutexAttributes As SECURITY_ATTRIBUTES, ByVal bInitialOwner As Integer, ByVal lpName As String) As Integer
	
	Public Declare Function GetLastError Lib "kernel32" () As Integer
	Public Declare Function FindWindow Lib "user32"  Alias "FindWindowA"(ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
	Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
	Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
	
	''' <summary>
	''' Two overloads of GetVersionExA; the size field set by the caller tells the API which
	''' structure it received.
	''' </summary>
	Public Declare Function GetVersionEx Lib "kernel32"  Alias "GetVersionExA"(ByRef lpVersionInformation As OSVERSIONINFO) As Integer
	Public Declare Function GetVersionEx Lib "kernel32"  Alias "GetVersionExA"(ByRef lpVersionInformation As OSVERSIONINFOEX) As Integer
	
	Public Const VER_SUITE_TERMINAL As Short = 16
	
	Public Structure OSVERSIONINFO
		Dim dwOSVersionInfoSize As Integer
		Dim dwMajorVersion As Integer
		Dim dwMinorVersion As Integer
		Dim dwBuildNumber As Integer
		Dim dwPlatformId As Integer
		<VBFixedString(128), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=128)> Public szCSDVersion As String
	End Structure
	
	Public Structure OSVERSIONINFOEX
		Dim dwOSVersionInfoSize As Integer
		Dim dwMajorVersion As Integer
		Dim dwMinorVersion As Integer
		Dim dwBuildNumber As Integer
		Dim dwPlatformId As Integer
		<VBFixedString(128), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=128)> Public szCSDVersion As String
		Dim wServicePackMajor As Short
		Dim wServicePackMinor As Short
		Dim wSuiteMask As Short
		Dim wProductType As Byte
		Dim wReserved As Byte
	End Structure
	
	Public Const WM_USER As Integer = &H400
	''' <summary>
	''' Message sent to the running instance's window when a second copy starts; WM_USER + 80 is
	''' &amp;H450, 1104.
	''' </summary>
	Public Const WM_ANOTHERINSTANCE As Decimal = WM_USER + 80
	
	''' <summary>
	''' Handle of the single-instance mutex; it stays open while this process holds the name and is
	''' set back to 0 when released.
	''' </summary>
	Public ghMutex As Integer
	
	Public Function AppPath() As String
		AppPath = Application.StartupPath
	End Function
	
	''' <summary>
	''' Precedence: a DataPath value under HKCU wins; otherwise when MultiUser is "yes" the roaming
	''' Application Data folder plus strPIMphonyCompleteName is used; otherwise the HKLM DataPath;
	''' otherwise the program folder. For example, with no HKCU value, MultiUser "No" and HKLM
	''' DataPath "D:\Shared", the result is "D:\Shared".
	''' </summary>
	Public Function DataPath() As String
		On Error GoTo PROC_ERR
		' Only the first call resolves; later calls return the cache, even after an error.
		If Len(sDataPath) = 0 Then
			Dim szTemp, szPathList, szReg_MultiUser, szReg_DataPath, szProfilePath, szDataPath As String
			
			' Seeded first, so an error part-way leaves the program folder cached and no later
			' call tries again.
			sDataPath = AppPath
			
			'Test if Private Config
			szTemp = Trim(GetKeyValue(HKEY_CURRENT_USER, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\AOCPhone", "DataPath"))
			szReg_MultiUser = Trim(GetKeyValue(HKEY_LOCAL_MACHINE, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\Install", "MultiUser"))
			' A missing MultiUser value counts as "yes".
			If Len(szReg_MultiUser) = 0 Then
				szReg_MultiUser = "yes"
			End If
			szReg_DataPath = Trim(GetKeyValue(HKEY_LOCAL_MACHINE, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\Install", "DataPath"))
			
			' Len used as a Boolean: any non-zero length counts as True.
			If Len(szTemp) Then
				sDataPath = szTemp
				bPrivateFiles = True 'Private Data Path
			Else
				If LCase(szReg_MultiUser) = "yes" Then
					'MULTIUSER
					' get PROFILES path
					szProfilePath = GetUserProfilePath
					' If the profile folder cannot be found, the program folder stays and
					' bPrivateFiles stays False.
					If Len(szProfilePath) Then
						sDataPath = szProfilePath & "\" & strPIMphonyCompleteName
						bPrivateFiles = True 'Private Data Path
					End If
				Else
					If Len(szReg_DataPath) Then
						sDataPath = szReg_DataPath
					End If
				End If
			End If
			' bPrivateFiles is already set here, so a per-user folder is created with default
			' security rather than the Everyone list.
			MakeSubDir(sDataPath)
		End If
		DataPath = sDataPath
		Exit Function
		
PROC_ERR: 
		LogError(MODULE_NAME & "DataPath", Nothing, "", "")
		DataPath = sDataPath
	End Function
	
	''' <summary>
	''' With an empty local name, WNetGetUserA reports the current user; the result is cut at the
	''' first null, and an empty string comes back when the call fails.
	''' </summary>
	Public Function GetUserName() As String
		Dim sUser_name As String = String.Empty
		Dim Ret_val As Short
		Dim sLocalName As String
		Dim sBuffer As String
		
		sLocalName = String.Empty
		sBuffer = Space(256)
		Ret_val = WNetGetUser(sLocalName, sBuffer, 255)
		If Ret_val = 0 Then
			sUser_name = Left(sBuffer, InStr(sBuffer, vbNullChar) - 1)
		End If
		GetUserName = sUser_name
	End Function
	
	
	''' <summary>
	''' Returns the roaming Application Data folder, created if missing, or an empty string on any
	''' failure.
	''' </summary>
	Public Function GetUserProfilePath() As String
		Dim Ret_val As String
		Dim Path As String
		
		GetUserProfilePath = String.Empty
		
		On Error GoTo PROC_ERR
		
		Path = New String(Chr(0), MAX_PATH)
		Ret_val = SHGetFolderPath(0, CSIDL_APPDATA Or CSIDL_FLAG_CREATE, 0, SHGFP_TYPE_CURRENT, Path)
		Select Case Ret_val
			Case S_OK
				' The API writes a null-terminated string into the null-filled buffer; everything
				' from the first null on is dropped.
				Path = VB.Left(Path, InStr(1, Path, VB.Chr(0), CompareMethod.Binary) - 1)
				GetUserProfilePath = Path
			Case S_FALSE
				LogError(MODULE_NAME & "GetUserProfilePath", Nothing, "The folder does not exist", "")
			Case E_INVALIDARG
				LogError(MODULE_NAME & "GetUserProfilePath", Nothing, "An invalid folder ID was specified", "")
		End Select
		
		Exit Function
		
PROC_ERR: 
		LogError(MODULE_NAME & "GetUserProfilePath", Nothing, "", "")
	End Function
	
	''' <summary>
	''' Same method as GetUserProfilePath, for the per-user Startup folder.
	''' </summary>
	Function GetUserStartupPath() As String
		Dim Ret_val As Integer
		Dim Path As String
		
		GetUserStartupPath = String.Empty
		
		On Error GoTo PROC_ERR
		
		Path = New String(Chr(0), MAX_PATH)
		Ret_val = SHGetFolderPath(0, CSIDL_STARTUP Or CSIDL_FLAG_CREATE, 0, SHGFP_TYPE_CURRENT, Path)
		Select Case Ret_val
			Case S_OK
				Path = VB.Left(Path, InStr(1, Path, VB.Chr(0), CompareMethod.Binary) - 1)
				GetUserStartupPath = Path
			Case S_FALSE
				LogError(MODULE_NAME & "GetUserStartupPath", Nothing, "The folder does not exist", "")
			Case E_INVALIDARG
				LogError(MODULE_NAME & "GetUserStartupPath", Nothing, "An invalid folder ID was specified", "")
		End Select
		
		Exit Function
		
PROC_ERR: 
		LogError(MODULE_NAME & "GetUserStartupPath", Nothing, "", "")
	End Function
	
	''' <summary>
	''' The first call forces DataPath to resolve; for example "C:\Data" gives "C:\Data\log.mdb".
	''' </summary>
	Public Function LogFileName() As String
		On Error GoTo PROC_ERR
		
		If Len(sLogFileName) = 0 Then
			sLogFileName = DataPath & "\" & LOG_FILENAME
		End If
		LogFileName = sLogFileName
		Exit Function
		
PROC_ERR: 
		LogError(MODULE_NAME & "LogFileName", Nothing, "", "")
		LogFileName = sLogFileName
	End Function
	
	Public Function PersListFileName() As String
		On Error GoTo PROC_ERR
		
		If Len(sPersListFIleName) = 0 Then
			sPersListFIleName = DataPath & "\" & PERSLIST_FILENAME
		End If
		PersListFileName = sPersListFIleName
		Exit Function
		
PROC_ERR: 
		LogError(MODULE_NAME & "PersListFileName", Nothing, "", "")
		PersListFileName = sPersListFIleName
	End Function
	
	Public Function SbcFileName() As String
		On Error GoTo PROC_ERR
		
		If Len(sSbcFileName) = 0 Then
			sSbcFileName = DataPath & "\" & SBC_FILENAME
		End If
		SbcFileName = sSbcFileName
		Exit Function
		
PROC_ERR: 
		LogError(MODULE_NAME & "SbcFileName", Nothing, "", "")
		SbcFileName = sSbcFileName
	End Function
	
	''' <summary>
	''' Besides naming the file, each call makes sure its folder exists and creates an empty file
	''' when none is there.
	''' </summary>
	Public Function PopupFileName() As String
		Dim intFileHandle As Short
		
		On Error GoTo PROC_ERR
		
		If Len(sPopupFileName) = 0 Then
			sPopupFileName = DataPath() & "\Wizards\" & POPUP_FILENAME
		End If
		
		' Runs on every call, even with a cached name; MakeDir does nothing for folders that
		' already exist.
		MakeSubDir(DataPath() & CfgPath)
		
		' Control Popup file Existence and Create if doesn't
		If Len(Dir(sPopupFileName, FileAttribute.Normal)) = 0 Then
			' Append mode creates a zero-length file without truncating. When data is shared, the
			' new file then gets the Everyone list so every user can write to it.
			intFileHandle = FreeFile
			FileOpen(intFileHandle, sPopupFileName, OpenMode.Append)
			FileClose(intFileHandle)
			'Set all Rights to Popup File
			Call SetFileEveryoneAccess(sPopupFileName)
		End If
		PopupFileName = sPopupFileName
		Exit Function
		
PROC_ERR: 
		LogError(MODULE_NAME & "PopupFileName", Nothing, "", "")
		PopupFileName = sPopupFileName
	End Function
	
	''' <summary>
	''' Creates every level of strPath in turn. For "C:\A\B" it calls MakeDir with "C:\", then
	''' "C:\A\", then, after the loop, "C:\A\B". A colon is looked for only when no backslash is
	''' left.
	''' </summary>
	Public Sub MakeSubDir(ByVal strPath As String)
		Dim dwPos As Short
		Dim dwSTmp As String
		Dim strTmp As String = ""
		
		On Error GoTo PROC_ERR
		
		dwSTmp = strPath
		
		Do
			dwPos = InStr(dwSTmp, gstrSEP_DIR)
			If dwPos = 0 Then dwPos = InStr(dwSTmp, gstrCOLON)
			If dwPos = 0 Then
				Exit Do
			Else
				strTmp = strTmp & Left(dwSTmp, dwPos)
				dwSTmp = Right(dwSTmp, Len(dwSTmp) - dwPos)
				MakeDir(strTmp)
			End If
		Loop 
		MakeDir(strPath)
		Exit Sub
		
PROC_ERR: 
		LogError(MODULE_NAME & "MakeSubDir", Nothing, strPath, "")
	End Sub
	
	Public Function VarPtr(ByVal o As Object) As Integer
		Dim hnd As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(o, System.Runtime.InteropServices.GCHandleType.Pinned)
		Dim ptr As Integer = hnd.AddrOfPinnedObject.ToInt32
		hnd.Free()
		VarPtr = ptr
	End Function
	
	''' <summary>
	''' Creates one folder if it is missing. When data is shared it gives the folder an access list
	''' letting Everyone modify; otherwise, or if building the descriptor fails, the folder gets
	''' default security. Failures are logged, not raised.
	''' </summary>
	Public Sub MakeDir(ByRef sPathName As String)
		
		Dim ret As Integer
		Dim SecurityAttr As SECURITY_ATTRIBUTES
		Dim secuD As SECURITY_DESCRIPTOR
		Dim SecurityAttributes As SECURITY_ATTRIBUTES
		Dim aAcl() As Byte
		' The access list and the descriptor stay pinned until the directory is created.
		Dim hAcl, hSecuD As System.Runtime.InteropServices.GCHandle
		
		On Error GoTo PROC_ERR
		
		' Dir with the Directory attribute returns a non-empty name when the folder already
		' exists.
		If Len(Dir(sPathName, FileAttribute.Directory)) = 0 Then
			' Set Access Rights For All: modify, but no change of permissions or owner
			If Not bPrivateFiles Then
				' The API reads nLength to check the structure size.
				SecurityAttr.nLength = System.Runtime.InteropServices.Marshal.SizeOf(SecurityAttr)
				SecurityAttr.bInheritHandle = True
				aAcl = EveryoneModifyAcl()
				' Pinned because the descriptor will hold the address of aAcl(0) until
				' CreateDirectory has run.
				hAcl = System.Runtime.InteropServices.GCHandle.Alloc(aAcl, System.Runtime.InteropServices.GCHandleType.Pinned)
				ret = InitializeSecurityDescriptor(secuD, SECURITY_DESCRIPTOR_REVISION)
				If ret = 0 Then
					LogError(MODULE_NAME & "MakeDir", Nothing, "InitializeSecurityDescriptor : Unable to Initialize New Security Descriptor for File : " & sPathName, "")
				Else
					
					ret = SetSecurityDescriptorDacl(secuD, True, aAcl(0), False)
					If ret = 0 Then
						LogError(MODULE_NAME & "MakeDir", Nothing, "SetSecurityDescriptorDacl : Unable to Set DACL to Security Descriptor for File : " & sPathName, "")
						
					Else
						' The descriptor is pinned too, since SecurityAttr carries only its
						' address.
						hSecuD = System.Runtime.InteropServices.GCHandle.Alloc(secuD, System.Runtime.InteropServices.GCHandleType.Pinned)
						SecurityAttr.lpSecurityDescriptor = hSecuD.AddrOfPinnedObject
					End If
				End If
			End If
			' The pointer is set only when both descriptor steps succeeded, so each failure path
			' falls back to default security.
			If SecurityAttr.lpSecurityDescriptor <> IntPtr.Zero Then
				ret = CreateDirectory(sPathName, SecurityAttr)
			Else
				ret = CreateDirectoryNull(sPathName, SecurityAttributes)
			End If
			If ret = 0 Then
				LogError(MODULE_NAME & "MakeDir", Nothing, sPathName, "")
			End If
		End If
		
' Reached on success and, through Resume, on error, so both pins are always released; IsAllocated
' skips handles never taken.
PROC_EXIT: 
		If hSecuD.IsAllocated Then hSecuD.Free()
		If hAcl.IsAllocated Then hAcl.Free()
		Exit Sub
		
PROC_ERR: 
		LogError(MODULE_NAME & "MakeDir", Nothing, sPathName, "")
		Resume PROC_EXIT
	End Sub
	
	''' <summary>
	''' Replaces only the file's access list (DACL_SECURITY_INFORMATION). Returns 0 on success or
	''' for private data, -1 or -2 when the descriptor cannot be built, and otherwise the Win32
	''' error from SetFileSecurity.
	''' </summary>
	Public Function SetFileEveryoneAccess(ByRef sFileName As String) As Integer
		
		Dim ret As Integer
		Dim sTextLog As String
		Dim oSecurityDesc As SECURITY_DESCRIPTOR
		
		' Per-user data keeps its default permissions; the function returns 0.
		If bPrivateFiles Then Exit Function
		
		ret = InitializeSecurityDescriptor(oSecurityDesc, SECURITY_DESCRIPTOR_REVISION)
		If ret = 0 Then
			LogError(MODULE_NAME & "SetFileEveryoneAccess", Nothing, "InitializeSecurityDescriptor - Unable to Initialize New Security Descriptor for File : " & sFileName, "")
			SetFileEveryoneAccess = -1
			Exit Function
		End If
		
		' The access list stays pinned while the descriptor points to it.
		Dim aAcl() As Byte = EveryoneModifyAcl()
		' Held until SetFileSecurity returns, because the descriptor points into aAcl.
		Dim hAcl As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(aAcl, System.Runtime.InteropServices.GCHandleType.Pinned)
		ret = SetSecurityDescriptorDacl(oSecurityDesc, 1, aAcl(0), False)
		If ret = 0 Then
			hAcl.Free()
			LogError(MODULE_NAME & "SetFileEveryoneAccess", Nothing, "SetSecurityDescriptorDacl - Unable to Set DACL to Security Descriptor for File : " & sFileName, "")
			SetFileEveryoneAccess = -2
			Exit Function
		End If
		
		ret = SetFileSecurity(sFileName, DACL_SECURITY_INFORMATION, oSecurityDesc)
		hAcl.Free()
		' Under Option Strict Off, False compares as 0, the API's failure value.
		If ret = False Then
			' Declare functions record the last Win32 error, so LastDllError holds
			' SetFileSecurity's error code here.
			SetFileEveryoneAccess = Err.LastDllError()
			LogError(MODULE_NAME & "SetFileEveryoneAccess", Nothing, "SetFileSecurity - Unable to Set New Security Descriptor to File : " & sFileName, "")
		Else
			sTextLog = "Everyone Modify Set on File: " & sFileName
			Call MsgInform(sTextLog)
		End If
	End Function
	
	''' <summary>
	''' The access list given to the shared data: Everyone may read, write and delete, inherited
	''' by what a folder holds, but may not change the permissions or the owner.
	''' </summary>
	Private Function EveryoneModifyAcl() As Byte()
		' Container ACL, not for a directory-service object, with room for one entry.
		Dim oDacl As New System.Security.AccessControl.DiscretionaryAcl(True, False, 1)
		oDacl.AddAccess(System.Security.AccessControl.AccessControlType.Allow, New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing), System.Security.AccessControl.FileSystemRights.Modify Or System.Security.AccessControl.FileSystemRights.Synchronize, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None)
		' Sized to BinaryLength so GetBinaryForm writes the raw native ACL that
		' SetSecurityDescriptorDacl expects.
		Dim aAcl(oDacl.BinaryLength - 1) As Byte
		oDacl.GetBinaryForm(aAcl, 0)
		EveryoneModifyAcl = aAcl
	End Function
	
	''' <summary>
	''' Only sends the text, with a newline, to SubMain.OutputDebugString; nothing is shown to the
	''' user.
	''' </summary>
	Public Sub MsgInform(ByRef strMsg As String)
		Call SubMain.OutputDebugString(strMsg & vbNewLine)
	End Sub
	
	''' <summary>
	''' True when FindFirstFileA matches the path; its search handle is closed before returning.
	''' </summary>
	Private Function IsFileExist(ByRef FileName As String) As Boolean
		Dim FD As WIN32_FIND_DATA
		Dim hFind As Integer
		
		On Error GoTo PROC_ERR
		
		IsFileExist = False
		
		hFind = FindFirstFile(FileName, FD)
		
		If hFind <> INVALID_HANDLE_VALUE Then
			IsFileExist = True
			Call FindClose(hFind)
		End If
		
		Exit Function
		
PROC_ERR: 
		LogError(MODULE_NAME & "IsFileExist", Nothing, FileName, "")
	End Function
	
	Private Function GetRegsvrPath() As String
		On Error GoTo PROC_ERR
		
		Dim strFile As String
		strFile = ""
		Dim Length As Integer
		Dim tmp As String
		
		tmp = Space(260)
		' The return value is the length without the terminating null, so Left keeps just the
		' folder path.
		Length = GetSystemDirectory(tmp, Len(tmp))
		strFile = Left(tmp, Length)
		strFile = strFile & "\regsvr32.exe"
		If IsFileExist(strFile) Then
			GetRegsvrPath = strFile
		Else
			GetRegsvrPath = ""
		End If
		Exit Function
		
PROC_ERR: 
		LogError(MODULE_NAME & "GetRegsvrPath", Nothing, strFile, "")
		GetRegsvrPath = ""
	End Function
	
	''' <summary>
	''' Starts regsvr32 with /s, which registers without dialogs, and returns the process id from
	''' Shell without waiting. WaitOnProgram can take that id to get the exit code.
	''' </summary>
	Public Function COMRegister(ByVal strFilename As String) As Integer
		On Error GoTo PROC_ERR
		
		Dim idProg As Integer
		Dim stRegsvrPath As String
		
		stRegsvrPath = GetRegsvrPath()
		' A quote in the file name would break the quoted command line, so such names return 0 and
		' nothing runs.
		If Len(stRegsvrPath) <> 0 AndAlso InStr(strFilename, """") = 0 Then
			idProg = Shell("""" & stRegsvrPath & """ /s """ & strFilename & """", AppWinStyle.NormalFocus)
			COMRegister = idProg
		Else
			COMRegister = 0
		End If
		Exit Function
		
PROC_ERR: 
		LogError(MODULE_NAME & "COMRegister", Nothing, strFilename, "")
	End Function
	
	'Wait for a subprogram, Return Exit Code, Returns -1 if Call Failed
	Public Function WaitOnProgram(ByVal idProg As Integer, Optional ByVal WaitDead As Boolean = False) As Integer
		' With WaitDead the thread blocks until the process ends. Otherwise it polls the exit code
		' and pumps messages with DoEvents so the forms keep responding.
		Dim hProg As Integer
		Dim iRetVal As Integer
		Dim lpExitCode As Integer
		
		On Error GoTo PROC_ERR
		
		' OpenProcess returns 0 for an id that is not running or cannot be opened; nothing is
		' waited on then.
		hProg = OpenProcess(PROCESS_ALL_ACCESS, False, idProg)
		If hProg <> 0 Then
			If WaitDead Then
				iRetVal = WaitForSingleObject(hProg, INFINITE)
				If iRetVal = WAIT_FAILED Then
					Call CloseHandle(hProg)
					Exit Function
				End If
				Call GetExitCodeProcess(hProg, lpExitCode)
			Else
				Call GetExitCodeProcess(hProg, lpExitCode)
				' 259 is the code GetExitCodeProcess reports while the process is still running.
				Do While lpExitCode = STILL_ACTIVE
					System.Windows.Forms.Application.DoEvents()
					Call GetExitCodeProcess(hProg, lpExitCode)
				Loop 
			End If
			Call CloseHandle(hProg)
			WaitOnProgram = lpExitCode
		End If
		Exit Function
		
PROC_ERR: 
		LogError(MODULE_NAME & "WaitOnProgram", Nothing, Str(idProg), "")
	End Function
	
	''' <summary>
	''' Maps a language index to its folder name in tLanguageInfo, loading the table on first use.
	''' Out-of-range indexes and entries with an empty sPath give "us".
	''' </summary>
	Public Function str_LangId_To_LangStr(ByVal lLangId As Integer) As String
		Dim strLang As String
		
		strLang = "us" 'english by default
		If Not bLanguageInfo Then
			Call SplitLanguageChoice(ReadLanguageChoice)
		End If
		If ((lLangId >= LBound(tLanguageInfo)) And (lLangId <= UBound(tLanguageInfo))) Then
			If Len(tLanguageInfo(lLangId).sPath) Then
				strLang = tLanguageInfo(lLangId).sPath
			End If
		End If
		str_LangId_To_LangStr = strLang
	End Function
	
	Public Function ISTerminalServicesEnabled(ByVal strSuiteName As String) As Boolean
		Dim Buff As String
		Dim IsTSE As Boolean
		Dim osv As OSVERSIONINFO
		Dim osvex As OSVERSIONINFOEX
		
		IsTSE = False
		' 148 bytes: five Integers (20) plus the 128-character version string.
		osv.dwOSVersionInfoSize = 148
		osv.szCSDVersion = Space(128)
		
		If GetVersionEx(osv) = API_FALSE Then
			'Can't use GetVersionEx(version information)
		ElseIf osv.dwMajorVersion = 5 Then
			' 156 bytes: the 148 above plus three Shorts and two Bytes (8).
			osvex.dwOSVersionInfoSize = 156
			osvex.szCSDVersion = Space(128)
			If GetVersionEx(osvex) = API_FALSE Then
				'Can't use GetVersionEx(extended version information)
			ElseIf (osvex.wSuiteMask And VER_SUITE_TERMINAL) = VER_SUITE_TERMINAL Then
				' Reached when the VER_SUITE_TERMINAL bit (16) is set; a suite mask of &H110
				' includes it.
				IsTSE = True
			End If
		ElseIf osv.dwMajorVersion = 4 And osv.dwMinorVersion = 0 Then
			' Major version 4.0 has no suite mask, so the registry ProductSuite value must equal
			' strSuiteName exactly. Any other version gives False.
			Buff = GetKeyValue(HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Control\ProductOptions", "ProductSuite")
			If strSuiteName = Buff Then
				IsTSE = True
			End If
		End If
		ISTerminalServicesEnabled = IsTSE
	End Function
	
	''' <summary>
	''' Claims a named mutex to tell whether another copy runs and returns one of the LNG_ codes.
	''' When this process takes the mutex as the first instance, the handle stays in ghMutex.
	''' </summary>
	Public Function IsAlreadyRunning(ByVal StrAppName As String, ByVal StrWindName As String) As Integer
		
		Dim sTitle As String
		Dim hWnd As Integer
		Dim lRet As Integer
		Dim lErr As Integer
		Dim SecurityAttr As SECURITY_ATTRIBUTES
		Dim Found As Boolean
		Dim osv As OSVERSIONINFO
		Dim lenuser As Integer
		Dim nameuser As String
		Dim Ret_val As Integer
		Dim MutexName As String = String.Empty
		
		On Error GoTo PROC_ERR
		
		' A zero descriptor pointer gives the mutex default security.
		SecurityAttr.nLength = VB.Len(SecurityAttr)
		SecurityAttr.lpSecurityDescriptor = 0
		SecurityAttr.bInheritHandle = 0
		
		lRet = LNG_PREV_INSTANCE_NOT_FOUND
		Found = False
		' Without Terminal Services the mutex is named after the application. Version 5 puts it in
		' the Global namespace; other versions use the bare name.
		If Not ISTerminalServicesEnabled("Terminal Server") Then
			osv.dwOSVersionInfoSize = 148
			osv.szCSDVersion = Space(128)
			If GetVersionEx(osv) = API_FALSE Then
				'Can't use GetVersionEx(version information)
			ElseIf osv.dwMajorVersion = 5 Then
				MutexName = "Global\" & StrAppName
			Else
				MutexName = StrAppName
			End If
			
			' Not owned: the mutex serves only as a name marker.
			ghMutex = CreateMutex(SecurityAttr, False, MutexName)
			' Read at once, before any other call can overwrite the last error.
			lErr = Err.LastDllError() 'GetLastError()
			If ghMutex Then
				' The name already existed. If a window with that title is found, it is brought
				' forward, told about the new start, and the handle is closed, so the result is 1.
				If lErr = ERROR_ALREADY_EXISTS Then
					lRet = LNG_PREV_INSTANCE_FOUND
					
					sTitle = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
					
					hWnd = FindWindow(vbNullString, StrWindName)
					If hWnd Then
						Call SetForegroundWindow(hWnd)
						Call SendMessage(hWnd, WM_ANOTHERINSTANCE, 0, 0)
					Else
						' No such window: the other holder is taken as gone, so this process keeps
						' the handle and the result is 0.
						Found = True
					End If
					
					If Found = False Then
						'Release our marker on the mutex.
						Call CloseHandle(ghMutex)
						ghMutex = API_FALSE
					Else
						lRet = LNG_PREV_INSTANCE_NOT_FOUND
					End If
				End If
			Else
				' The mutex exists but its security keeps this user out, as when another user
				' started it, so the result is 2.
				If lErr = ERROR_ACCESS_DENIED Then
					Call CloseHandle(ghMutex)
					ghMutex = API_FALSE
					lRet = LNG_MULTIUSER_PREV_INSTANCE_FOUND
				End If
			End If
		Else
			' Under Terminal Services the mutex is named per user in the Global namespace, so the
			' same user collides across sessions while other users do not.
			lenuser = 200 ' pour mémoire le premier exemple donnait 100, celui de la DDK 256
			nameuser = New String(Chr(0), lenuser)
			Ret_val = GetUserNameApi(nameuser, lenuser)
			' nameuser still carries its null padding; the ANSI name passed to CreateMutex ends at
			' the first null, so the mutex name is Global\ followed by the user name.
			nameuser = "Global\" & nameuser
			ghMutex = CreateMutex(SecurityAttr, 0, nameuser)
			lErr = Err.LastDllError()
			If ghMutex Then
				If lErr = ERROR_ALREADY_EXISTS Then
					' ExistingInstance finds and shows a copy this process can reach, giving 1;
					' otherwise the copy is taken to run in another session, giving 3. The handle
					' is closed in both cases.
					If ExistingInstance(StrWindName) Then
						lRet = LNG_PREV_INSTANCE_FOUND
					Else
						lRet = LNG_MULTIUSER_TSE_PREV_INSTANCE_FOUND
					End If
					Call CloseHandle(ghMutex)
					ghMutex = API_FALSE
				End If
			Else
				If lErr = ERROR_ACCESS_DENIED Then ' Access denied
					lRet = LNG_MULTIUSER_TSE_PREV_INSTANCE_FOUND
					Call CloseHandle(ghMutex)
					ghMutex = API_FALSE
				End If
			End If
		End If
		IsAlreadyRunning = lRet
		Exit Function
		
PROC_ERR: 
		LogError(MODULE_NAME & "IsAlreadyRunning", Nothing, "", "")
		' After logging, execution goes on at the next statement, so the function still returns
		' the lRet reached so far.
		Resume Next
	End Function
	
	''' <summary>
	''' Looks for another process with the same process name and executable path whose token can be
	''' opened. The first one found has its main window restored and brought forward, and the
	''' function returns True.
	''' </summary>
	Private Function ExistingInstance(ByRef wndName As String) As Boolean
		Dim hToken As IntPtr
		Dim wi As WindowsIdentity = WindowsIdentity.GetCurrent()
		Dim curProcess As Process = Process.GetCurrentProcess()
		Dim procs As Process() = Process.GetProcesses()
		ExistingInstance = False
		For	Each p As Process In procs
			If curProcess.Id <> p.Id Then
				If curProcess.ProcessName = p.ProcessName Then
					' Another user's process cannot be opened: it is not this user's instance.
					Try
						' Reading MainModule of a process this user cannot open throws a
						' Win32Exception, caught below, so that process is skipped.
						If curProcess.MainModule.FileName = p.MainModule.FileName Then
							If OpenProcessToken(p.Handle, TOKEN_QUERY, hToken) Then
								Dim wi2 As WindowsIdentity = New WindowsIdentity(hToken)
								ExistingInstance = True
								' p.MainWindowHandle is passed as a 32-bit Integer to both window
								' calls.
								SubMain.OpenIcon(p.MainWindowHandle.ToInt32)
								SetForegroundWindow(p.MainWindowHandle.ToInt32)
								CloseHandle(hToken)
							End If
						End If
					Catch ex As System.ComponentModel.Win32Exception
					End Try
					' Stops at the first instance shown.
					If ExistingInstance Then Exit For
				End If
			End If
		Next p
	End Function
	
	' this sub has been designed to copy HKLM setting to HKCU when multiuser
	Public Sub CopyHKLM2HKCU()
		' Does this for "lang" and "Help": an existing HKCU value is kept; an empty one is filled
		' from HKLM, or "0" when HKLM has none. For example, empty HKCU lang and HKLM lang "5"
		' write "5" to HKCU.
		On Error GoTo PROC_ERR
		
		Dim sTextLog, ValLCID, ValStr, ValInt As String
		Dim lpHKCU As String = "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\AOCPhone\Settings"
		Dim lpHKLM As String = "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\Install"
		
		ValLCID = VB.Trim(GetKeyValue(HKEY_CURRENT_USER, lpHKCU, "lang"))
		If VB.Len(ValLCID) = 0 Then
			'Now Check if there is a value set for the current machine
			ValLCID = VB.Trim(GetKeyValue(HKEY_LOCAL_MACHINE, lpHKLM, "lang"))
			If VB.Len(ValLCID) = 0 Then
				ValLCID = "0"
			End If
			Call UpdateKey(HKEY_CURRENT_USER, lpHKCU, "lang", ValLCID)
		End If
		
		ValInt = VB.Trim(GetKeyValue(HKEY_CURRENT_USER, lpHKCU, "Help"))
		If VB.Len(ValInt) = 0 Then
			'Now Check if there is a value set for the current machine
			ValInt = VB.Trim(GetKeyValue(HKEY_LOCAL_MACHINE, lpHKLM, "Help"))
			If VB.Len(ValInt) = 0 Then
				ValInt = "0"
			End If
			Call UpdateKey(HKEY_CURRENT_USER, lpHKCU, "Help", ValInt)
		End If
		
		Exit Sub
PROC_ERR: 
		With Err
			' This error path shows a critical message box with the error number and description
			' instead of logging, adding the Erl line when it is non-zero.
			sTextLog = "Error " & Err.Number & " '" & Err.Description & "' occured in " & MODULE_NAME & "CopyHKLM2HKCU" & IIf(Erl <> 0, " at line " & Erl & ".", ".")
			Dim rep As Short = MsgBox(sTextLog, MsgBoxStyle.Critical, "Titre")
		End With
	End Sub
	
End Module
