' Provides language and charset support: a language table parsed from an installer string, and a
' font charset taken from the user's chosen language and applied to forms and controls. The table
' is filled once, when first needed, by ReadLanguageChoice followed by SplitLanguageChoice, with
' bLanguageInfo as the guard. InitFontChartSet must run before either font routine, because both
' read the cached mFontChartset, which is 0 until then. ReplaceHolders is a separate helper that
' fills numbered placeholders in a localized string.
Option Strict Off
Option Explicit On
Module localize
	
	'This module contains all public data & functions for localization
	
	Private Const MODULE_NAME As String = "localize."
	
	Public Const PHONECONFIG_KEY As String = "\4902\AOCPhone" 'Base of parameter in registry
	Private Const PHONE_PARAM_SUBKEY As String = "Settings" 'Parameter subkey
	Public Const LANG_VALUE As String = "lang" 'Value name for LANGUAGE
	
	'Language specific strings
	
	'Standalone help name
	Public Const HELPNAME As String = "\aochelp.chm"
	Public Const HELPNAME_PDF As String = "\aochelp.pdf"
	
	'DLL name
	Public Const Section As String = "Settings"
	Public Const DIALRESDLL As String = "\dialRes.dll"
	Public Const PHONERESDLL As String = "\PhoneRes.dll"
	Public Const DRVRESDLL As String = "\drvRes.dll"
	Public Const POPUPRESDLL As String = "\PopupRes.dll"
	Public Const AOCWIZRESDLL As String = "\WizInt.dll"
	
	Public Const ENGLISH As String = "us"
	Public Const FRENCH As String = "fr"
	Public Const SPANISH As String = "sp"
	Public Const GERMAN As String = "ger"
	Public Const HUNGARIAN As String = "hun"
	Public Const POLISH As String = "plk"
	Public Const CZECH As String = "csy"
	Public Const DUTCH As String = "nl"
	Public Const ITALIAN As String = "it"
	
	Public Const I_ENGLISH As Short = 0
	Public Const I_FRENCH As Short = 1
	Public Const I_GERMAN As Short = 2
	Public Const I_SPANISH As Short = 3
	Public Const I_HUNGARIAN As Short = 4
	Public Const I_POLISH As Short = 5
	Public Const I_CZECH As Short = 6
	Public Const I_DUTCH As Short = 7
	Public Const I_ITALIAN As Short = 8
	''' <summary>
	''' I_MAXLANG equals the highest index, I_ITALIAN, not the number of languages.
	''' </summary>
	Public Const I_MAXLANG As Short = 8
	
	Private mFontChartset As Short
	
	''' <summary>
	''' Returns the charset for the language index stored under the user's Settings key. With the
	''' default table and a stored "4", entry 4 has path "hun" and charset 238, so 238 is returned.
	''' Index 6 has no item in the default string, so its empty path gives 0. An out-of-range index
	''' or any error also gives 0.
	''' </summary>
	Private Function GetChartset() As Short
        Dim lLanguage As Integer
        Dim sLanguage As String
        Dim sChoice As String

        On Error GoTo PROC_ERR

        ' The company part of the path comes from the executing assembly's CompanyName, so
        ' changing that metadata moves the key.
        sLanguage = Trim(mLibApi32.GetKeyValue(HKEY_CURRENT_USER, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\AOCPhone\Settings", LANG_VALUE))
        lLanguage = Val(sLanguage)
        GetChartset = 0

        'Init. Language string & info table
        If (bLanguageInfo = False) Then
            sChoice = ReadLanguageChoice()
            SplitLanguageChoice(sChoice)
        End If

        If (lLanguage >= LBound(tLanguageInfo) And lLanguage <= UBound(tLanguageInfo)) Then
            If (Len(tLanguageInfo(lLanguage).sPath) <> 0) Then
                GetChartset = tLanguageInfo(lLanguage).lCharset
            End If
        End If

PROC_EXIT:
        Exit Function

PROC_ERR:
        LogError(MODULE_NAME & "GetChartset")

        GetChartset = 0
        Resume PROC_EXIT
    End Function
	
	Public Sub InitFontChartSet()
		
		mFontChartset = GetChartset()
	End Sub
	
	Public Sub SetFontChartset(ByRef frm As System.Windows.Forms.Form)
        Dim ctl As System.Windows.Forms.Control
        Dim fFormStd As System.Drawing.Font

        ' Errors on a single control are skipped, so the rest of the form is still processed.
        On Error Resume Next

        ' Only direct children of the form are visited, so controls inside containers keep their
        ' font. Each font is rebuilt from its own settings with the charset of the language.
        For Each ctl In frm.Controls
            fFormStd = ctl.Font
            fFormStd = New System.Drawing.Font(fFormStd.Name, fFormStd.Size, fFormStd.Style, fFormStd.Unit, mFontChartset)
            ctl.Font = fFormStd
        Next ctl

    End Sub
	
	''' <summary>
	''' Applies the same charset rebuild to this one control only. Its child controls keep their
	''' fonts.
	''' </summary>
	Public Sub SetFontCharsetToControl(ByRef ctl As System.Windows.Forms.Control)
        Dim fFormStd As System.Drawing.Font

        On Error Resume Next

        fFormStd = ctl.Font
        fFormStd = New System.Drawing.Font(fFormStd.Name, fFormStd.Size, fFormStd.Style, fFormStd.Unit, mFontChartset)
        ctl.Font = fFormStd
    End Sub
	
	''' <summary>
	''' Replaces the first occurrence of each "%n" with the n-th extra argument. Working from the
	''' highest index down stops "%1" from matching the start of "%10" before "%10" is handled. For
	''' example, "%0 of %1" with "3" and "5" gives "3 of 5". With no extra arguments UBound is -1,
	''' the loop is skipped and the string is returned unchanged.
	''' </summary>
	Public Function ReplaceHolders(ByVal sString As String, ByVal ParamArray avReplace() As Object) As String
        Dim sHolder As String
        Dim sReplace As String
        Dim lIndex As Short
        Dim cc As Short

        For cc = UBound(avReplace) To LBound(avReplace) Step -1
            sHolder = "%" & CStr(cc)
            lIndex = InStr(1, sString, sHolder, Microsoft.VisualBasic.CompareMethod.Binary)
            sReplace = avReplace(cc - LBound(avReplace))
            If (lIndex <> 0) Then
                sString = Left(sString, lIndex - 1) & sReplace & Mid(sString, lIndex + Len(sHolder))
            End If
        Next
        ReplaceHolders = sString
    End Function
    ''' <summary>
    ''' One language entry: fields 1 to 3 of an "index,path,resource,charset" item, stored at the
    ''' slot given by its index.
    ''' </summary>
    Public Structure udtLanguageInfo
        Dim sPath As String
        Dim lRessource As Integer
        Dim lCharset As Integer
    End Structure

    Public bLanguageInfo As Boolean
    Public tLanguageInfo() As udtLanguageInfo

    ''' <summary>
    ''' Parses items separated by ";", each of the form "index,path,resource,charset", into
    ''' tLanguageInfo. The first pass finds the highest index so the table can be sized to it; ReDim
    ''' discards any earlier contents. Indexes that are not listed keep an empty path, which
    ''' GetChartset treats as having no language. Items without exactly four fields are logged and
    ''' skipped. A non-numeric index raises an error that PROC_ERR logs, and bLanguageInfo may
    ''' already be True by then. The function returns 0 on every path.
    ''' </summary>
    Public Function SplitLanguageChoice(ByRef strChoice As String) As Integer
        Dim lReturn As Integer
        Dim lMax As Integer
        Dim i As Integer
        Dim aValue() As String
        Dim avFormat() As String
        Dim lChoiceNumber As Integer

        On Error GoTo PROC_ERR

        lReturn = 0

        'Find max index
        aValue = Split(strChoice, ";")
        For i = LBound(aValue) To UBound(aValue)
            avFormat = Split(aValue(i), ",")
            ' With Option Strict off, the trimmed text is compared and assigned as a number, so
            ' spaces after ";" do not matter.
            If (Trim(avFormat(0)) > lMax) Then
                lMax = Trim(avFormat(0))
            End If
        Next

        'Init. info table
        ReDim tLanguageInfo(lMax)
        bLanguageInfo = True

        'Fill table
        For i = LBound(aValue) To UBound(aValue)
            avFormat = Split(aValue(i), ",")
            If (LBound(avFormat) = 0 And UBound(avFormat) = 3) Then
                lChoiceNumber = Trim(avFormat(0))
                tLanguageInfo(lChoiceNumber).sPath = Trim(avFormat(1))
                If (Len(tLanguageInfo(lChoiceNumber).sPath) = 0) Then
                    LogError(MODULE_NAME & "SplitLanguageChoice", , "Wrong language string (no path): >" & aValue(i) & "<")
                    tLanguageInfo(lChoiceNumber).lRessource = 0
                    tLanguageInfo(lChoiceNumber).lCharset = 0
                Else
                    tLanguageInfo(lChoiceNumber).lRessource = Trim(avFormat(2))
                    ' A zero resource is logged, but the charset is still stored. An empty path,
                    ' by contrast, zeroes both.
                    If (tLanguageInfo(lChoiceNumber).lRessource = 0) Then
                        LogError(MODULE_NAME & "SplitLanguageChoice", , "Wrong language string (ressource = null): >" & aValue(i) & "<")
                    End If
                    tLanguageInfo(lChoiceNumber).lCharset = Trim(avFormat(3))
                End If
            Else
                LogError(MODULE_NAME & "SplitLanguageChoice", , "Wrong language string (incorrect param number): >" & aValue(i) & "<")
            End If
        Next
PROC_EXIT:
        SplitLanguageChoice = lReturn
        Exit Function

PROC_ERR:
        LogError(MODULE_NAME & "SplitLanguageChoice")
        Resume PROC_EXIT
    End Function

    ''' <summary>
    ''' Reads the installer's LanguageChoice under the machine key. An empty value and a failed read
    ''' both give the same built-in default list, written out in both places.
    ''' </summary>
    Public Function ReadLanguageChoice() As String
        Dim aReturn As String

        On Error GoTo PROC_ERR

        aReturn = Trim(mLibApi32.GetKeyValue(mLibApi32.HKEY_LOCAL_MACHINE, "Software\" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName & "\4902\Install", "LanguageChoice"))
        'Setup default value
        'As it's localized, no localization
        If (Len(aReturn) = 0) Then aReturn = "0,us,5900,0; 1,fr,5901,0; 2,ger,5902,0; 3,sp,5903,0; 4,hun,5904,238; 5,plk,5905,238; 7,nl,5907,0; 8,it,5909,0"
PROC_EXIT:
        ReadLanguageChoice = aReturn
        Exit Function

PROC_ERR:
        LogError(MODULE_NAME & "ReadLanguageChoice")
        aReturn = "0,us,5900,0; 1,fr,5901,0; 2,ger,5902,0; 3,sp,5903,0; 4,hun,5904,238; 5,plk,5905,238; 7,nl,5907,0; 8,it,5909,0"
        Resume PROC_EXIT

    End Function
End Module
