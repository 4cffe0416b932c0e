' Appends error records to a per-user log file and can also echo them to the debugger. LogError
' first takes a snapshot of the current Err state. It then builds a tab-separated line of time,
' source and procedure, caller parameters, the VB error and the last Win32 error, and appends that
' line to DataPath()\error_<user name>.log. The file name is built on first use and kept in
' sLogErrorFileName for the rest of the process. LogErrorToOutputDebugString turns the debugger
' echo on or off for all later calls, and DecodeAPIErrors turns Win32 error codes into the
' system's message text.
Option Strict Off
Option Explicit On
Module mLogError
	
	Private Const MODULE_NAME As String = "mLogError."
	
	Public Const FORMAT_MESSAGE_FROM_SYSTEM As Short = &H1000S
	
	Private Const LOGERROR_PATH As String = ""
	Private Const LOGERROR_NAME As String = "error_"
	Private Const LOGERROR_EXT As String = ".log"
	Private Const DEBUGSTRING_SEPARATOR As String = " # "
	' avoid to loose Excel cells when pasting tab separated in extern utils
	' such as editor, analyzer etc
	Private Const LOGERROR_SEPARATOR As String = Chr(9)
	' Error Related varialbe
	Private Const LOGERROR_EMPTY As String = "-"
	
	''' <summary>
	''' Empty until the first LogError call builds the path; after that the same path is reused for
	''' every record.
	''' </summary>
	Private sLogErrorFileName As String
	Private bOutputDebugString As Boolean
	
	Public Declare Function FormatMessage Lib "kernel32"  Alias "FormatMessageA"(ByVal dwFlags As Integer, ByRef lpSource As Object, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As String, ByVal nSize As Integer, ByRef Arguments As Integer) As Integer
	Public Declare Sub OutputDebugString Lib "kernel32"  Alias "OutputDebugStringA"(ByVal lpOutputString As String)
	
    Public Sub LogError(ByVal ProcName As String, Optional ByRef FormObject As Object = Nothing, Optional ByRef ParamString As String = "", Optional ByRef sErrDateTime As String = "")

        Dim sError As String
        Dim iLogErrorFileNum As Short
        Dim lErrNumber As Integer
        Dim lErrLastDll As Integer
        Dim lErrLine As Integer
        '-------------------------------------------------------------------------------------------------
        ' Prepare goods to be recorded
        sError = Err.Description
        ' The Err values are read before the On Error statement below, because executing On Error
        ' clears the Err object.
        lErrLastDll = Err.LastDllError
        lErrNumber = Err.Number
        Dim sModule As String
        Dim sErrNumber As String
        Dim sErrDllNumber As String
        Dim sSourceName As String

        sSourceName = Err.Source
        lErrLine = Erl()
        On Error GoTo ErrLog

        ' sErrDateTime is ByRef, so a caller that passes an empty variable gets the generated
        ' timestamp back.
        If Len(sErrDateTime) = 0 Then sErrDateTime = Format(Now, "dd/MM/yyyy HH:mm:ss")

        ' error number handhling
        If lErrNumber <> 0 Then
            ' Example: error 5 with description "Invalid procedure call" becomes "Invalid
            ' procedure call - 5 (0x5)".
            sErrNumber = sError & " - " & CStr(lErrNumber) & " (0x" & Hex(lErrNumber) & ")"
        Else
            sErrNumber = LOGERROR_EMPTY
        End If
        If lErrLastDll <> 0 Then
            sErrDllNumber = DecodeAPIErrors(lErrLastDll) & " - " & CStr(lErrLastDll) & " (0x" & Hex(lErrLastDll) & ")"
        Else
            sErrDllNumber = LOGERROR_EMPTY
        End If

        sModule = "Err: "
        If Len(sSourceName) Then
            sModule = sModule & sSourceName
        Else
            ' When there is no error source, the product name from the executing assembly's
            ' version info is used instead.
            sModule = sModule & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductName
        End If
        ' FormObject is late bound and needs a Caption member; if the member is missing, ErrLog
        ' runs and Resume Next skips only this step.
        If Not FormObject Is Nothing Then sModule = sModule & "." & FormObject.Caption

        sModule = sModule & " - " & ProcName
        If lErrLine <> 0 Then sModule = sModule & " line " & CStr(lErrLine)

        If Len(sModule) = 0 Then sModule = LOGERROR_EMPTY
        If Len(ParamString) = 0 Then ParamString = LOGERROR_EMPTY
        iLogErrorFileNum = FreeFile
        If Len(sLogErrorFileName) = 0 Then
            sLogErrorFileName = DataPath() & "\" & LOGERROR_NAME & GetUserName() & LOGERROR_EXT
        End If
        ' The file is opened in Append mode and closed right after the write, so each record is
        ' added without keeping the file open between calls.
        FileOpen(iLogErrorFileNum, sLogErrorFileName, OpenMode.Append)
        PrintLine(iLogErrorFileNum, sErrDateTime & LOGERROR_SEPARATOR & sModule & LOGERROR_SEPARATOR & ParamString & LOGERROR_SEPARATOR & sErrNumber & LOGERROR_SEPARATOR & sErrDllNumber)
        FileClose(iLogErrorFileNum)

        If bOutputDebugString Then OutputDebugString(sErrDateTime & DEBUGSTRING_SEPARATOR & sModule & DEBUGSTRING_SEPARATOR & ParamString & DEBUGSTRING_SEPARATOR & sErrNumber & DEBUGSTRING_SEPARATOR & sErrDllNumber & vbCrLf)

        Exit Sub
' A failing step is reported to the debugger and Resume Next carries on with the following
' statement, so LogError does not raise.
ErrLog:
        OutputDebugString(MODULE_NAME & "LogError - " & Err.Description & vbCrLf)
        Resume Next
    End Sub

	
	
	Public Sub LogErrorToOutputDebugString(ByVal bValue As Boolean)

		bOutputDebugString = bValue

	End Sub
	
    Public Function DecodeAPIErrors(ByVal errorCode As Integer) As String
        Dim l_StringBuf As String
        Dim l_Result As Integer

        l_StringBuf = Space(256)
        ' FormatMessage returns the number of characters written into the 256-character buffer, or
        ' 0 on failure.
        l_Result = FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, 0, errorCode, 0, l_StringBuf, 256, 0)
        If l_Result > 0 Then
            ' System messages end with CR LF, which the - 2 removes; for a 30-character result, 28
            ' characters are kept.
            DecodeAPIErrors = Left(l_StringBuf, l_Result - 2)
        Else
            DecodeAPIErrors = "Unknown Error."
        End If

    End Function
End Module
