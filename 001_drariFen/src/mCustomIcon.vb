' Loads icon and image files for forms and adjusts the Win32 icons of their windows. When no
' folder is given, file names are resolved against AppPath(). Each loader catches its own errors
' and writes them to SubMain.OutputDebugString instead of raising them, so a failed load leaves
' the form unchanged or returns Nothing. After a managed Icon is assigned, WM_SETICON is sent with
' a zero handle to drop the window's small icon. CustomizationAppIcon relies on GetMainhWnd to
' find the top-level owner window, and gives that window the form's big icon.
Option Strict Off
Option Explicit On
Module mCustomIcon
	
	Private Const MODULE_NAME As String = "mCustomIcon."
	
	'Declarations API
	' Callbacks SendMessage
	Public Const GWL_HWNDPARENT As Short = (-8)
	' Window Constants
	Public Const WM_GETICON As Short = &H7FS
	''' <summary>
	''' For both messages wParam is ICON_SMALL or ICON_BIG; for WM_SETICON, lParam is the new icon
	''' handle, and a zero handle removes the icon of that kind.
	''' </summary>
	Public Const WM_SETICON As Short = &H80S
	Public Const ICON_SMALL As Short = 0
	Public Const ICON_BIG As Short = 1
	' Window Long
	Public Declare Function GetWindowLong Lib "user32"  Alias "GetWindowLongA"(ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
	' SendMessage
	Private Declare Function SendMessage Lib "user32"  Alias "SendMessageA"(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
	
	'---------------------------------------------------------------------------------------
	' Procedure : CustomizationReadIcon
	' DateTime  : 03/09/2004 22:55
	' Purpose   : define an Icon to the form
	'---------------------------------------------------------------------------------------
	'
	Public Sub CustomizationReadIcon(ByRef frmIn As System.Windows.Forms.Form, ByVal FileName As String, Optional ByVal filePath As String = "", Optional ByVal IconSize As Short = 0)
		
		On Error GoTo LHandle
		' An empty path means the application folder, and the name is joined to it with a literal
		' backslash.
		If Len(filePath) = 0 Then filePath = AppPath()
		frmIn.Icon = New System.Drawing.Icon(filePath & "\" & FileName)
		
		' Only the default IconSize of 0 removes the small icon; any other value keeps whatever
		' small icon the window has after the Icon assignment.
		If IconSize = 0 Then
			' The zero lParam removes the window's small icon; the handle is narrowed to 32 bits
			' to fit the Integer-typed declaration.
			SendMessage(frmIn.Handle.ToInt32, WM_SETICON, ICON_SMALL, 0)
		End If
		
Exit Sub
' Errors only reach the debugger output, so the caller gets no sign that the icon was not loaded.
LHandle: 
		Dim S As String
		S = "Error " & Err.Number & " '" & Err.Description & "' occured in " & "mCustomIcon.CustomizationReadIcon" & IIf(Erl(), " at line " & Erl() & ".", ".")
		SubMain.OutputDebugString(S)
		
	End Sub
	
	'---------------------------------------------------------------------------------------
	' Procedure : CustomizationReadImage
	' DateTime  : 20/09/2005 22:55
	' Purpose   : get Image of the picture
	'---------------------------------------------------------------------------------------
	'
	Public Function CustomizationReadImage(ByVal FileName As String, Optional ByVal filePath As String = "") As System.Drawing.Image
		
		On Error GoTo LHandle
		Dim imgInstance As System.Drawing.Image = Nothing
		
		If Len(filePath) = 0 Then filePath = AppPath()
		' FromFile is Shared, so calling it through the Nothing variable does not dereference it;
		' the file stays locked until the image is disposed, and on failure the handler runs and
		' Nothing is returned.
		CustomizationReadImage = imgInstance.FromFile(IO.Path.Combine(filePath, FileName))
		
Exit Function
LHandle: 
		Dim S As String
		S = "Error " & Err.Number & " '" & Err.Description & "' occured in " & "mCustomIcon.CustomizationReadImage" & IIf(Erl(), " at line " & Erl() & ".", ".")
		SubMain.OutputDebugString(S)
		
	End Function
	Public Function CustomizationReadIconImage(ByVal FileName As String, Optional ByVal filePath As String = "", Optional ByVal iSize As Short = 32) As System.Drawing.Image
		
		On Error GoTo LHandle
		Dim imgInstance As System.Drawing.Image = Nothing
		
		If Len(filePath) = 0 Then filePath = AppPath()
		' Loads the file the same way as CustomizationReadImage and returns Nothing when loading
		' fails.
		CustomizationReadIconImage = imgInstance.FromFile(IO.Path.Combine(filePath, FileName))
		
Exit Function
LHandle: 
		Dim S As String
		S = "Error " & Err.Number & " '" & Err.Description & "' occured in " & "mCustomIcon.CustomizationReadIcoImage" & IIf(Erl(), " at line " & Erl() & ".", ".")
		SubMain.OutputDebugString(S)
		
	End Function
	'---------------------------------------------------------------------------------------
	' Procedure : CustomizationSetFrmIcon
	' DateTime  : 03/09/2004 22:55
	' Purpose   : set Icon same as master form
	'---------------------------------------------------------------------------------------
	'
	Public Sub CustomizationSetFrmIcon(ByRef frmIn As System.Windows.Forms.Form, Optional ByRef frmMaster As System.Windows.Forms.Form = Nothing)
		
		On Error GoTo LHandle
		' When frmMaster is omitted it is Nothing, so this access raises an error that goes to the
		' handler and leaves frmIn's icon unchanged.
		frmIn.Icon = frmMaster.Icon
		SendMessage(frmIn.Handle.ToInt32, WM_SETICON, ICON_SMALL, 0)
		
Exit Sub
LHandle: 
		Dim S As String
		S = "Error " & Err.Number & " '" & Err.Description & "' occured in " & "mCustomIcon.CustomizationSetFrmIcon" & IIf(Erl(), " at line " & Erl() & ".", ".")
		SubMain.OutputDebugString(S)
		
	End Sub
	'---------------------------------------------------------------------------------------
	' Procedure : CustomizationAppIcon
	' DateTime  : 03/09/2004 22:55
	' Purpose   : set a application icon to the taskbar
	'---------------------------------------------------------------------------------------
	'
	Public Sub CustomizationAppIcon(ByRef frmIn As System.Windows.Forms.Form)
		
		Dim iPrevIcon As Integer
		Dim lhWnd As Integer
		
		' Zero means the form has no owner window, and then nothing is changed; this Sub has no
		' error handler, so failures reach the caller.
		lhWnd = GetMainhWnd(frmIn)
		If lhWnd Then
			' Reads the handle of the form's big icon, which is 0 if it has none; passing 0 on to
			' the owner then removes the owner's big icon.
			iPrevIcon = SendMessage(frmIn.Handle.ToInt32, WM_GETICON, ICON_BIG, 0)
			SendMessage(lhWnd, WM_SETICON, ICON_BIG, iPrevIcon)
		End If
		
	End Sub
	'---------------------------------------------------------------------------------------
	' Procedure : GetMainhwnd
	' Purpose   : the top-level owner window handle of the form, or 0 if there is none
	'---------------------------------------------------------------------------------------
	
	Public Function GetMainhWnd(ByRef frmIn As System.Windows.Forms.Form) As Integer
		
		On Error GoTo LHandle
		Dim Parent As Integer
		Dim hWnd As Integer
		' For a top-level window GWL_HWNDPARENT yields its owner, so the loop climbs the owner
		' chain and Parent keeps the last nonzero handle. Example: form F is owned by A, and A is
		' unowned, so hWnd=A, Parent=A, the next read gives 0 and A is returned; with no owner the
		' loop never runs and 0 is returned.
		hWnd = GetWindowLong(frmIn.Handle.ToInt32, GWL_HWNDPARENT)
		
		Do While hWnd <> 0
			Parent = hWnd
			hWnd = GetWindowLong(Parent, GWL_HWNDPARENT)
		Loop 
' Reached both when the loop ends and on an error, so in either case the last handle found so far
' is returned.
LHandle: 
		GetMainhWnd = Parent
		
	End Function
End Module
